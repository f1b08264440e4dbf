' EncodageResult
Public Enum EncodageResult
	''' <summary>
	''' Zero is success, and the two nonzero values tell a failure from an abort.
	''' </summary>
	Succeeded = 0
	Failed = 1
	Aborted = 2
End Enum
