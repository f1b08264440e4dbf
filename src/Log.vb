' Appends lines to a log file whose path must be set through FileName first. Until then, WriteLine
' writes nothing. Each entry is prefixed with the executing assembly's file name and suffixed with
' the caller's source file and line when symbols supply them. WriteLine discards any error.
Option Compare Text

Imports System.IO
Imports System.Reflection
Imports System.Diagnostics

Public Class Log

    Private Shared _fileName As String = String.Empty
    Public Shared Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Shared Sub Delete()
        If File.Exists(_fileName) Then File.Delete(_fileName)
    End Sub
    Public Shared Sub WriteLine(ByVal text As String)
        Try
            Dim logText As String = String.Empty
            If Not text.Equals(String.Empty) Then
                logText += IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location) & " : "
                logText += text
                Dim strClassName As String
                Dim lngLineNumber As Integer
                ' Skipping one frame makes frame 0 the method that called WriteLine.
                Dim st As New StackTrace(1, True) ' frame #1; need file info
                strClassName = Path.GetFileName(st.GetFrame(0).GetFileName)
                lngLineNumber = st.GetFrame(0).GetFileLineNumber
                If strClassName <> Nothing Then
                    logText += " - "
                    logText += strClassName
                End If
                ' GetFileLineNumber returns 0 when no line is known, and this comparison is
                ' against 0.
                If lngLineNumber <> Nothing Then
                    logText += " - "
                    logText += "line " & lngLineNumber.ToString
                End If
            End If
            ' Empty text still appends a blank line.
            If Not _fileName.Equals(String.Empty) Then
                File.AppendAllText(_fileName, logText & ControlChars.CrLf)
            End If
        Catch
        End Try
    End Sub
End Class
