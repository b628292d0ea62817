Partial Public Class clsFolderToProcess
    ''' <summary>
    ''' True when the folder holds media files of the type being scanned: only such folders get a
    ''' hash of their media files.
    ''' </summary>
    Public ReadOnly Property MediaTypeFolders As Boolean
        Get
            Return HashCode <> ""
        End Get
    End Property
End Class
