''' <summary>
''' The cover-art report for one audio file of a batch: its folder, its name, whether a front cover
''' is embedded (with its size) and the folder image found (with its size).
''' </summary>
Public Class AlbumArtProcessingInfo
    Public Property Folder As String = ""
    Public Property FileName As String = ""
    Public Property Embedded As String = ""
    Public Property FolderImage As String = ""

    ''' <summary>The row the batch screen's grid shows for this file.</summary>
    Public Function ToRow() As List(Of String)
        Return New List(Of String) From {Folder, FileName, Embedded, FolderImage}
    End Function
End Class
