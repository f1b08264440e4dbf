Option Compare Text

Imports System.IO

''' <summary>
''' Wraps ExecutableUpdate so that the update file's URL, learned in the base class's file-info
''' step, is remembered, and the downloaded bytes are written to a chosen path and then launched.
''' </summary>
Public Class ApplicationUpdate
    Inherits ExecutableUpdate

    Public Event FileInfosCompleted(ByVal sender As Object, ByVal name As String, ByVal version As String)
    Public Event DownloadSucceeded(ByVal sender As Object)

    ''' <summary>
    ''' Set by MyBase_FileInfosCompleted and passed to the base download by DownloadFile, so the
    ''' file-info step has to complete first or the initial empty string is sent.
    ''' </summary>
    Private updateFileUrl As String = ""
    ''' <summary>
    ''' Set by DownloadFile before the base download begins and read when the bytes arrive.
    ''' </summary>
    Private updateFileDestination As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Keeps only the URI and passes name and version on through this class's own event.
    ''' </summary>
    Private Sub MyBase_FileInfosCompleted(ByVal sender As Object, ByVal value As UpdateFileInfos) Handles MyBase.FileInfosCompleted
        updateFileUrl = value.Uri
        OnFileInfosCompleted(value.Name, value.Version)
    End Sub

    ''' <summary>
    ''' Any failure while opening the destination, writing to it or starting the process ends in
    ''' OnDownloadFailed instead of the success event.
    ''' </summary>
    Private Sub MyBase_DownloadSucceeded(ByVal sender As Object, ByVal binData As Byte()) Handles MyBase.DownloadSucceeded
        Try
            Dim writer As New BinaryWriter(New FileStream(updateFileDestination, FileMode.Create, FileAccess.Write))
            Try
                writer.Write(binData)
            Catch ex As Exception
                ' The Finally closes the writer before the outer Catch turns this exception into a
                ' failure.
                Throw New Exception("Download file write error")
            Finally
                writer.Close()
            End Try

            ' lance le setup
            ' It starts before the success is raised, so a setup that can't start raises only the failure.
            System.Diagnostics.Process.Start(updateFileDestination)

            OnDownloadSucceeded()

        Catch ex As Exception
            OnDownloadFailed()
        End Try
    End Sub


    ''' <summary>
    ''' The argument is a local destination path, not a URL.
    ''' </summary>
    Public Overloads Sub DownloadFile(ByVal destination As String)
        updateFileDestination = destination
        MyBase.DownloadFile(updateFileUrl)
    End Sub

    Protected Sub OnFileInfosCompleted(name As String, version As String)
        RaiseEvent FileInfosCompleted(Me, name, version)
    End Sub

    Protected Sub OnDownloadSucceeded()
        RaiseEvent DownloadSucceeded(Me)
    End Sub
End Class
