''' <summary>
''' Choices after a successful video encoding: OK, or open the destination directory.
''' </summary>
Public Enum DialogVideoEncodingSucceededResult
    OK
    OpenDestinationDirectory
End Enum
