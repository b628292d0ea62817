Imports System.IO

''' <summary>
''' Disc-art check of one album folder for the batch screen (discart.png, discart.jpg, or a
''' cdart.png that is renamed to discart.png). The folder's row is announced through RowProcessed.
''' </summary>
Public Class BatchDiscArtInfoProcessor
    Public Shared Event RowProcessed(pInfo As List(Of String))

    Private ReadOnly mSupportedsForTagging As String = ".flac .mp3 .wav .wavpack .m4a .mp4 .dsf .ape .aiff .mpc .ogg"
    Private ReadOnly _Directory As DirectoryInfo
    Private _HasAudioFiles As Boolean = False

    Public Sub New(pDirectory As DirectoryInfo)
        _Directory = pDirectory
    End Sub

    Public Async Function InitializeAudioFiles() As Task
        _HasAudioFiles = Await Task.Run(Function() _Directory.GetFiles("*.*").
                                            Any(Function(f) f.Extension <> "" AndAlso mSupportedsForTagging.Contains(f.Extension.ToLower)))
    End Function

    Public Async Function ProcessArt() As Task
        If Not _HasAudioFiles Then Return
        Dim lRow As List(Of String) = Await New clsAlbumArtFolderProcessor().ProcessAlbumDiscArtMediaFilesAsync(_Directory)
        If lRow IsNot Nothing Then RaiseEvent RowProcessed(lRow)
    End Function
End Class
