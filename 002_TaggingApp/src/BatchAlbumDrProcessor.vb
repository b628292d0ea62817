Imports System.IO

''' <summary>
''' Album dynamic range of one folder for the batch screen: read from foo_dr.txt or mmh_dr.txt,
''' else measured from the tracks (which writes mmh_dr.txt). The folder's row (folder, "DRnn") is
''' announced through RowProcessed.
''' </summary>
Public Class BatchAlbumDrProcessor
    Public Shared Event RowProcessed(pInfo As List(Of String))

    Private ReadOnly mSupportedsForTagging As String = ".flac .mp3 .wav .wavpack .m4a .mp4 .dsf .dff .ape .aiff .mpc .ogg .w64 .wv .mka"
    Private ReadOnly _Directory As DirectoryInfo
    Private _HasAudioFiles As Boolean = False

    ''' <summary>True re-measures the tracks and rewrites mmh_dr.txt even when a DR file exists.</summary>
    Public Shared Property CreateNewDRFiles As Boolean = False

    Public Sub New(pDirectory As DirectoryInfo)
        _Directory = pDirectory
    End Sub

    Public Async Function InitializeAudioFiles() As Task
        _HasAudioFiles = Await Task.Run(Function() _Directory.GetFiles("*.*").
                                            Any(Function(f) f.Extension <> "" AndAlso mSupportedsForTagging.Contains(f.Extension.ToLower)))
    End Function

    Public Async Function ProcessDR() As Task
        If Not _HasAudioFiles Then Return
        Dim lDR As String = Await New clsDRFolderProcessor().ImportDRfromDRFile(_Directory, CreateNewDRFiles)
        RaiseEvent RowProcessed(New List(Of String) From {_Directory.FullName, lDR})
    End Function
End Class
