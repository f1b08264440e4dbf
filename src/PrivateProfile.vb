' Reads and writes typed entries of one INI file through the ANSI Win32 profile functions, using
' the path the instance was built with. Each getter passes its default as text to the API, so a
' missing entry comes back as that default, then parses the returned buffer with the invariant
' culture and falls back to the default whenever parsing throws. Singles are stored with a comma
' as decimal separator, and GetSingle turns commas back into dots before parsing.
Option Compare Text

Imports System.Runtime.InteropServices

''' <summary>
''' Classe di accesso alle funzioni API per i file INI
''' Dichiarazioni in Visual Basic
''' </summary> 
Public Class PrivateProfile

    ''' <summary>
    ''' Passed as the file name to every API call; set only by the constructor.
    ''' </summary>
    Private FullPath As String

    ''' <summary>
    ''' VBByRefStr marshals each String by reference as an ANSI buffer and copies changes back into
    ''' the managed string.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
        Private Shared Function WritePrivateProfileString( _
            <MarshalAs( _
            UnmanagedType.VBByRefStr)> ByRef lpSectionName As String, _
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String, _
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpValue As String, _
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) _
        As Integer
    End Function

    ''' <summary>
    ''' Writes the entry's text, or lpDefault when the entry is absent, into lpValue up to nSize
    ''' characters; the copy-back of lpValue is how callers receive the result.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileStringA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetPrivateProfileString( _
           <MarshalAs( _
           UnmanagedType.VBByRefStr)> ByRef lpSectionName As String, _
           <MarshalAs( _
           UnmanagedType.VBByRefStr)> ByRef lpKeyName As String, _
           <MarshalAs( _
           UnmanagedType.VBByRefStr)> ByRef lpDefault As String, _
           <MarshalAs( _
           UnmanagedType.VBByRefStr)> ByRef lpValue As String, _
           ByVal nSize As Integer, _
           <MarshalAs( _
           UnmanagedType.VBByRefStr)> ByRef lpFilename As String) _
               As Integer
    End Function

    Sub New(ByVal FullPath As String)
        Me.FullPath = FullPath
    End Sub

    Public Sub WriteString(ByVal szSectionName As String, ByVal szKeyName As String, ByVal value As String)
        WritePrivateProfileString(szSectionName, szKeyName, value, Me.FullPath)
    End Sub

    Public Function GetString(ByVal szSectionName As String, ByVal szKeyName As String, ByVal defaultValue As String) As String
        ' The 256-character buffer length is passed as nSize, so longer values are cut to fit it.
        Dim retValue As String = New String(String.Empty, 256)
        GetPrivateProfileString(szSectionName, szKeyName, defaultValue, retValue, retValue.Length, Me.FullPath)
        ' Strips the null characters left around the text in the fixed-size buffer.
        Return retValue.Trim(vbNullChar)
    End Function

    Public Sub WriteSingle(ByVal szSectionName As String, ByVal szKeyName As String, ByVal value As Single)
        Dim s As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
        ' Example: 2.5 becomes "2.5" in invariant form and is written as "2,5".
        Dim t As String = s.Replace(".", ",")

        s = t.Trim(vbNullChar)
        WritePrivateProfileString(szSectionName, szKeyName, s, Me.FullPath)
    End Sub

    Public Function GetSingle(ByVal szSectionName As String, ByVal szKeyName As String, ByVal defaultValue As Single) As Single
        Try
            Dim s As String = Convert.ToString(defaultValue, System.Globalization.CultureInfo.InvariantCulture)
            Dim retValue As String = New String(String.Empty, 256)
            GetPrivateProfileString(szSectionName, szKeyName, s, retValue, retValue.Length, Me.FullPath)
            ' Reverses WriteSingle: "2,5" becomes "2.5" and parses as 2.5; the default text,
            ' already dotted, passes through unchanged.
            Dim t As String = retValue.Replace(",", ".")
            retValue = t.Trim(vbNullChar)

            Return Convert.ToSingle(retValue, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            ' Any text that is not a number, including an empty value, yields the caller's
            ' default.
            Return defaultValue
        End Try
    End Function

    Public Sub WriteBoolean(ByVal szSectionName As String, ByVal szKeyName As String, ByVal value As Boolean)
        Dim s As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
        WritePrivateProfileString(szSectionName, szKeyName, s, Me.FullPath)
    End Sub

    Public Function GetBoolean(ByVal szSectionName As String, ByVal szKeyName As String, ByVal defaultValue As Boolean) As Boolean
        Try
            Dim s As String = Convert.ToString(defaultValue, System.Globalization.CultureInfo.InvariantCulture)
            Dim retValue As String = New String(String.Empty, 256)
            GetPrivateProfileString(szSectionName, szKeyName, s, retValue, retValue.Length, Me.FullPath)
            retValue = retValue.Trim(vbNullChar)

            ' Only "True" or "False" parse, in any letter case; values such as "1" or "yes" throw
            ' and return the default.
            Return Convert.ToBoolean(retValue, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    Public Sub WriteInteger(ByVal szSectionName As String, ByVal szKeyName As String, ByVal value As Integer)
        Dim s As String = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
        WritePrivateProfileString(szSectionName, szKeyName, s, Me.FullPath)
    End Sub

    Public Function GetInteger(ByVal szSectionName As String, ByVal szKeyName As String, ByVal defaultValue As Integer) As Integer
        Try
            Dim s As String = Convert.ToString(defaultValue, System.Globalization.CultureInfo.InvariantCulture)
            Dim retValue As String = New String(String.Empty, 256)
            GetPrivateProfileString(szSectionName, szKeyName, s, retValue, retValue.Length, Me.FullPath)
            retValue = retValue.Trim(vbNullChar)

            ' Non-numeric text or a value outside the Int32 range throws and returns the default.
            Return Convert.ToInt32(retValue, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function


End Class
