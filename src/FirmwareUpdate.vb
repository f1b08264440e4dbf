''' <summary>
''' Specializes the update client for firmware. When the base lookup completes, it keeps the name,
''' version and address and re-raises only the version. When the base download succeeds, it packs
''' the bytes with that name and version and saves them to the destination passed to DownloadFile.
''' GetFileInfos must therefore finish before DownloadFile, and a failed save is reported through
''' the base DownloadFailed event.
''' </summary>
Public Class FirmwareUpdate
	Inherits ExecutableUpdate

	Private updateFileUrl As String = ""
	Private updateFileDestination As String = ""
	Private updateFile As New LocalFirmwareUpdateFile
	Public Event FileInfosCompleted(ByVal sender As Object, ByVal version As String)
	Public Event DownloadSucceeded(ByVal sender As Object)

	Public Overloads Sub DownloadFile(ByVal destination As String)
		updateFileDestination = destination
		MyBase.DownloadFile(updateFileUrl)
	End Sub

	Protected Sub OnFileInfosCompleted(ByVal version As String)
		RaiseEvent FileInfosCompleted(Me, version)
	End Sub
	Protected Sub OnDownloadSucceeded()
		RaiseEvent DownloadSucceeded(Me)
	End Sub


	Private Sub MyBase_FileInfosCompleted(ByVal sender As Object, ByVal value As UpdateFileInfos) Handles MyBase.FileInfosCompleted
		updateFile.BinName = value.Name
		updateFile.BinVersion = value.Version
		updateFileUrl = value.Uri
		OnFileInfosCompleted(value.Version)
	End Sub

	Private Sub MyBase_DownloadSucceeded(ByVal sender As Object, ByVal binData As Byte()) Handles MyBase.DownloadSucceeded
		updateFile.BinData = binData
		If updateFile.Save(updateFileDestination) Then
			OnDownloadSucceeded()
		Else
			OnDownloadFailed()
		End If
	End Sub

End Class
