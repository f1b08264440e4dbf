''' <summary>
''' Codes 1 to 4 for moving, copying, deleting or renaming files, stored as UInt32.
''' </summary>
Public Enum FileOperationType As UInt32
	FO_MOVE = &H1
	FO_COPY = &H2
	FO_DELETE = &H3
	FO_RENAME = &H4
End Enum
