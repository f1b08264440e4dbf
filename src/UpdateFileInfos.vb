''' <summary>
''' Name, version and download address of one update file, each empty by default.
''' </summary>
Public Class UpdateFileInfos

	Public Name As String = String.Empty
	Public Version As String = String.Empty
	Public Uri As String = String.Empty

End Class
