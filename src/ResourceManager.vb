Option Compare Text

Imports System.Xml

Public Class ResourceManager
    Private Const FILE_NAME As String = "Res.xml"
    ''' <summary>
    ''' Res.xml next to the executable, resolved once when the class is first used.
    ''' </summary>
    Private Shared _filePath As String = System.IO.Path.Combine(Application.StartupPath, FILE_NAME)
    ''' <summary>
    ''' Loaded on the first GetText and cached for later calls; any error resets it to Nothing so
    ''' the next call reloads the file.
    ''' </summary>
    Private Shared _doc As XmlDocument = Nothing

    ''' <summary>
    ''' Returns the inner text of resources/category/string whose name attribute matches, or an
    ''' empty string when the file, the node or the load is missing.
    ''' </summary>
    Public Shared Function GetText(ByVal category As String, ByVal name As String) As String
        Try
            If IO.File.Exists(_filePath) = False Then Return String.Empty
            If _doc Is Nothing Then
                _doc = New XmlDocument
                ' With no resolver, external resources referenced by the XML are not fetched
                ' during Load.
                _doc.XmlResolver = Nothing
                _doc.Load(_filePath)
            End If

            Dim node As XmlNode = _doc.SelectSingleNode("resources/" & category & "/string[@name='" & name & "']")
            If node Is Nothing Then Return String.Empty
            Return node.InnerText

        Catch ex As Exception
            _doc = Nothing
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A missing entry gives an empty format string, so the result is empty whatever the arguments
    ''' are.
    ''' </summary>
    Public Shared Function GetText(ByVal category As String, ByVal name As String, ByVal ParamArray arg As Object()) As String
        Return String.Format(GetText(category, name), arg)
    End Function


End Class
