''' <summary>
''' Captures a folder's or file's last write time when its path or info is assigned, so that
''' time can be written back after changes.
''' </summary>
Public Class FileSystemTimeStampUtilities

    Private Property OriginalDirectoryTimestamp As Date

    Private mWorkingDirectoryInfo As System.IO.DirectoryInfo
    Public Property WorkingDirectoryPath As String
        Get
            Return mWorkingDirectoryInfo.FullName
        End Get
        Set(value As String)
            mWorkingDirectoryInfo = New System.IO.DirectoryInfo(value)
            ' The timestamp is read at assignment, so changes made before this point are not
            ' undone by the reset.
            OriginalDirectoryTimestamp = mWorkingDirectoryInfo.LastWriteTime
        End Set
    End Property
    Public Property WorkingDirectoryInfo As System.IO.DirectoryInfo
        Get
            Return mWorkingDirectoryInfo
        End Get
        Set(value As System.IO.DirectoryInfo)
            mWorkingDirectoryInfo = value
            OriginalDirectoryTimestamp = value.LastWriteTime
        End Set
    End Property
    ''' <summary>
    ''' WorkingDirectoryPath or WorkingDirectoryInfo must be set first; otherwise the field is
    ''' Nothing and this throws.
    ''' </summary>
    Public Sub ResetDirectoryLastWriteTime()
        mWorkingDirectoryInfo.LastWriteTime = OriginalDirectoryTimestamp
    End Sub

    Private Property OriginalFileTimestamp As Date
    Private mWorkingDFileInfo As System.IO.FileInfo
    Public Property WorkingFilePath As String
        Get
            Return mWorkingDFileInfo.FullName
        End Get
        Set(value As String)
            mWorkingDFileInfo = New System.IO.FileInfo(value)
            OriginalFileTimestamp = mWorkingDFileInfo.LastWriteTime
        End Set
    End Property
    Public Property WorkingDFileInfo As System.IO.FileInfo
        Get
            Return mWorkingDFileInfo
        End Get
        Set(value As System.IO.FileInfo)
            mWorkingDFileInfo = value
            OriginalFileTimestamp = value.LastWriteTime
        End Set
    End Property
    ''' <summary>
    ''' The same rule applies here: a working file must be assigned first.
    ''' </summary>
    Public Sub ResetFileLastWriteTime()
        WorkingDFileInfo.LastWriteTime = OriginalFileTimestamp
    End Sub

    Public Shared Sub DeleteFileWithoutChangingDirectoryTimestamp(filePath As String)
        ' A missing file is a no-op, and the folder is left untouched.
        If System.IO.File.Exists(filePath) Then
            Dim directoryPath = System.IO.Path.GetDirectoryName(filePath)
            ' Any exception from these steps is caught and ignored.
            Try
                ' This is read before the delete because removing an entry updates the
                ' folder's last write time.
                Dim dateLastChanged = System.IO.Directory.GetLastWriteTime(directoryPath)
                System.IO.File.Delete(filePath)
                System.IO.Directory.SetLastWriteTime(directoryPath, dateLastChanged)
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
