Public Enum FileSystemError
    ERROR_SUCCESS = 0 ' The call succeeded.
    ERROR_FILE_NOT_FOUND = 2 ' The system cannot find the file specified.
    ERROR_PATH_NOT_FOUND = 3 ' The system cannot find the path specified.
End Enum
