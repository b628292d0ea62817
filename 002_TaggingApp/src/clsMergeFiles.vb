''' <summary>
''' Helper class to pass to MKVmerge.
''' </summary>
Public Class clsMergeInputFile
    Implements IComparable(Of clsMergeInputFile)

    Property ChannelNo As Integer = 0
    Property ChannelName As String = ""
    Property FileName As String = ""

    ' Implement CompareTo for sorting
    Public Function CompareTo(other As clsMergeInputFile) As Integer Implements IComparable(Of clsMergeInputFile).CompareTo
        ' Sorting orders inputs by ascending ChannelNo only, so inputs with the same channel
        ' number compare as equal.
        Return Me.ChannelNo.CompareTo(other.ChannelNo)
    End Function
End Class
Public Class clsMergeOutputFile

    Private _InputFiles As List(Of clsMergeInputFile) = New List(Of clsMergeInputFile)()
    ''' <summary>
    ''' The property cannot be reassigned, but it returns the live list, so callers can still change
    ''' its contents directly, as AddFile does.
    ''' </summary>
    ReadOnly Property InputFiles As List(Of clsMergeInputFile)
        Get
            Return _InputFiles
        End Get
    End Property
    Property OutputFileName As String = ""
    ''' <summary>
    ''' FolderName has no initialiser, so unlike OutputFileName it stays Nothing until it is set.
    ''' </summary>
    Property FolderName As String
    Public Sub AddFile(pFile As clsMergeInputFile)
        _InputFiles.Add(pFile)
    End Sub
End Class
