<Flags()> _
Public Enum FileOperationFlags As UInt16
	''' <summary>
	''' Do not display a progress dialog box.
	''' </summary>
	FOF_SILENT = &H4
	''' <summary>
	''' Respond with yes to all for any dialog box that is displayed.
	''' </summary>
	FOF_NOCONFIRMATION = &H10
	''' <summary>
	''' Preserve undo information, if possible.
	''' </summary>
	FOF_ALLOWUNDO = &H40
	''' <summary>
	''' Displays a progress dialog box but does not show the file names.
	''' </summary>
	FOF_SIMPLEPROGRESS = &H100
	''' <summary>
	''' Do not display a dialog box if an error occurs.
	''' </summary>
	FOF_NOERRORUI = &H400
	''' <summary>
	''' Ask if the file should be deleted when deleting files.
	''' Designed for Windows 95.
	''' </summary>
	FOF_WANTNUKEWARNING = &H4000
End Enum
