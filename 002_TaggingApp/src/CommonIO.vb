''' <summary>
''' Shared file-handling values.
''' </summary>
Public Class CommonIO
    ''' <summary>What happens to a processed file's temporary output once its result is read.</summary>
    Public Enum cEnumPostProcessAction
        Keep = 0
        Delete = 1
    End Enum
End Class
