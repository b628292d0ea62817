''' <summary>
''' Outcome of one file conversion; the conversion functions return 1 for a file they handled.
''' </summary>
Public Enum DoConvertResults
    Failed = 0
    Completed = 1
    Skipped = 2
End Enum
