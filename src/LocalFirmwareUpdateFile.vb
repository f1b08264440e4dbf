Imports System.IO

Imports System.IO.MemoryStream
Imports System.IO.FileStream

''' <summary>
''' Stored layout is the name and version as length-prefixed BinaryWriter strings, then the payload
''' with no length of its own, so a read takes every byte after the two strings as data.
''' </summary>
Public Class LocalFirmwareUpdateFile

    ''' <summary>
    ''' Shared by every instance, so reads and writes of these files within the process never
    ''' overlap.
    ''' </summary>
    Private Shared SyncObj As New Object

	Public BinName As String = ""
    Public BinVersion As String = ""
    Public BinData As Byte() = {}

    ' Constructors
    Public Sub New()
    End Sub

    Public Sub New(ByVal path As String)
        SyncLock SyncObj
            Try
                Dim br As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
                Try
                    BinName = br.ReadString()
                    BinVersion = br.ReadString()
                    BinData = br.ReadBytes(br.BaseStream.Length - br.BaseStream.Position)
                Catch ex As Exception
                    Trace.WriteLine("Erreur format fichier " & path)
                    ' A file that can't be read whole leaves no data, which Save refuses.
                    BinData = Nothing
                End Try
                br.Close()
            Catch ex As Exception
                Trace.WriteLine("Erreur ouverture fichier " & path)
                BinData = Nothing
            End Try
        End SyncLock
    End Sub

    Public Function Save(ByVal path As String) As Boolean
        Dim result As Boolean = False
        ' Nothing, left by a failed load, refuses the save, while the default empty array still
        ' writes a file with no payload.
        If Me.BinData Is Nothing Then Return result
        SyncLock SyncObj
            Try
                ' FileMode.Create replaces any existing file at path.
                Using bw As New BinaryWriter(New FileStream(path, FileMode.Create, FileAccess.Write))
                    bw.Write(BinName)
                    bw.Write(BinVersion)
                    bw.Write(BinData)
                End Using
                result = True
            Catch ex As Exception
                Trace.WriteLine("Erreur création fichier " & path)
            End Try
        End SyncLock
        Return result
    End Function

End Class
