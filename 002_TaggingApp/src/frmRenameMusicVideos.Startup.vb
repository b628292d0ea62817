' Sets up the form that lists media files for tagging and renaming. The constructor creates the
' DataTable schema behind the grid, with tag columns per file and extra chapter columns, reads
' config flags, styles group rows and computes a DPI scale. Load restores saved form settings and
' preferences. FormClosing cancels running mkvmerge and Matroska work before persisting settings.
' Grid handlers give the Original column a natural number-aware sort, keep group rows expanded,
' and blank Year values that convert to 0.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports DevExpress.XtraCharts.Native
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports System.ComponentModel
Imports DevExpress.Data.Filtering
Imports VelsaVo
Imports FlacLibSharp
Imports TagLib

Partial Public Class frmRenameMusicVideos
    Inherits XtraForm

    Private WithEvents oMatroskaHelper As MatroskaHelper
    Private WithEvents oGridHelper As GridHelper
    Private _CancelProcessing As Boolean = False
    Private mSupportedFileMediaTypesForProcessing As String = ""

    ''' <summary>
    ''' Matroska and MP4 extensions (mkv, mp4) appear in both the audio list and the video list
    ''' below.
    ''' </summary>
    Private mSupportedAudioFileTypesForProcessing As String = "*.flac *.m4a *.dsf *.wv *.wav *.w64 *.mp3 *.aac *.ape " &
                                                              "*.wavpack *.wma *.mkv *.mp4 *.mka"
    Private mSupportedVideoFileTypesForProcessing As String = "*.mkv *.mp4 *.vob *.m2ts *.avi *.ts" 'Supported Video File Types
    Private WithEvents objNFOs As clsMusicVideoNFOs
    Private WithEvents objRunMKVMergeWithProgress As New RunMKVMergeWithProgress
    Private _IsLoading As Boolean = True
    Private _UseJRiverXMLfiles As Boolean = False
    Private _LastOutputType As String = ""
    Private _SplitMKAmode As Boolean = False
    Private _NoSpltMKVOption As Boolean = False
    Private _GridSetupFile As String = ""
    Private _AudioOrVideoFileContext As String = ""
    Private mAlbumArtist As String = ""
    Private mAlbumName As String = ""
    Private _UseArtistInFileName As Boolean = False
    Private _MusicBrainzRealeaseID As String = ""
    Private _TagAndRenameMessage As String = ""
    Private _AlbumTags As New clsMKVAlbumTags
    ''' <summary>
    ''' Both stream indexes start at -1, before any audio stream index has been assigned.
    ''' </summary>
    Private _SelectedAudioStream As Integer = -1
    Private _CurrentDefaultAudioStream As Integer = -1
    Private _SelectedAudioStreamType As String = ""
    ''' <summary>
    ''' Stays 1 unless the constructor reads a DPI from the grid.
    ''' </summary>
    Private TextScaleFactor As Double = 1
    Private WithEvents _GroupRowButtonHelper As clsGroupRowButtonHelper
    Private _ImportedFilesHaveTrackNumbers As Boolean = False
    ''' <summary>
    ''' True only between ResizeBegin and ResizeEnd; while set, the display-text handler returns
    ''' early.
    ''' </summary>
    Private _Resizing As Boolean = False
    Private IsRunning As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        _MatroskaFilesList = New Dictionary(Of Integer, MatroskaFile)
        ' The config store is keyed by the application's product name, so it must exist before the
        ' two reads below and before Load and FormClosing use it.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        _UseArtistInFileName = ConfigManager.ReadBoolean("UseArtistInFileName", False)
        gCellUpdateFromTagEditorMode = ConfigManager.Read("CellUpdateFromTagEditorMode", "")
        GridControl1.ForceInitialize()
        ' Every tag column is a String, Year and Track included, while Cover holds raw image
        ' bytes. The final group of columns is for chapter rows, flagged by IsChapter.
        mdtFiles = New DataTable
        With mdtFiles
            With .Columns
                .Add("Original", GetType(String))
                .Add("NewName", GetType(String))
                .Add("Type", GetType(String))
                .Add("Folder", GetType(String))
                .Add("Artist", GetType(String))
                .Add("Title", GetType(String))
                .Add("Album", GetType(String))
                .Add("AlbumArtist", GetType(String))
                .Add("Year", GetType(String))
                .Add("Genre", GetType(String))
                .Add("Comment", GetType(String))
                .Add("Duration", GetType(String))
                .Add("Track", GetType(String))
                .Add("TrackCount", GetType(String))
                .Add("Disc", GetType(String))
                .Add("DiscCount", GetType(String))
                .Add("DiscSubTitle", GetType(String))
                .Add("Remixed", GetType(String))
                .Add("MUSICBRAINZ_ArtistID", GetType(String))
                .Add("MUSICBRAINZ_AlbumArtistID", GetType(String))
                .Add("MUSICBRAINZ_AlbumID", GetType(String))
                .Add("MUSICBRAINZ_ReleaseGroupID", GetType(String))
                .Add("Cover", GetType(Byte()))
                .Add("Info", GetType(String))
                .Add("IsChapter", GetType(Boolean))
                .Add("MatroskaFileID", GetType(Integer))
                .Add("NoOfChapters", GetType(Integer))
                'Chapter Columns
                .Add("ChapertUID", GetType(String))
                .Add("ChapterIndex", GetType(Integer))
                .Add("StartTimeDec", GetType(Decimal))
                .Add("EndTimeDec", GetType(Decimal))
            End With
        End With
        ' Top-level group rows get light text on black; deeper levels keep the black background
        ' but use dark gray text.
        AddHandler GridView1.GroupLevelStyle, Sub(s As Object, e As DevExpress.XtraGrid.Views.Grid.GroupLevelStyleEventArgs)
                                                  If e.Level = 0 Then
                                                      e.LevelAppearance.ForeColor = Color.WhiteSmoke
                                                      e.LevelAppearance.BackColor = Color.Black
                                                  Else
                                                      e.LevelAppearance.ForeColor = Color.FromArgb(50, 50, 50)
                                                      e.LevelAppearance.BackColor = Color.Black
                                                  End If
                                              End Sub
        Try
            ' The scale is relative to 96 DPI: a 144 DPI display gives 1.5. Any failure reading
            ' DeviceDpi falls back to 1.
            TextScaleFactor = GridControl1.DeviceDpi / 96
        Catch ex As Exception
            TextScaleFactor = 1
        End Try
    End Sub
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmRenameMusicVideos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings(False)
        _LastFolderSelected = ConfigManager.Read("MVRenameListFolder", "")
        chkUseArtistInFileName.Checked = _UseArtistInFileName
        GridView1.OptionsCustomization.AllowSort = True
        GridView1.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        GridControl1.AllowDrop = True
        EnableDisableControls()
    End Sub
    Private Sub frmRenameMusicVideos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The flag is raised first, so code that checks it can stop before the cancels below are
        ' attempted.
        _CancelProcessing = True
        ' Any exception from cancelling is swallowed, such as a helper that was never created, so
        ' the settings below are still written.
        Try
            objRunMKVMergeWithProgress.CancelProcess()
            oMatroskaHelper.CancelProcess = True
        Catch ex As Exception

        End Try

        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Write("UseArtistInFileName", _UseArtistInFileName)
        ' Persist follows the writes so that both the form layout and the checkbox setting are
        ' saved together.
        ConfigManager.Persist()
    End Sub
    Private Sub fResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        _Resizing = True
    End Sub
    Private Sub fResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        _Resizing = False
        ' Display text was skipped while resizing, so the grid is repainted once resizing ends.
        GridView1.Invalidate()
    End Sub
    Private Sub GridView1_CustomColumnSort(sender As Object, e As CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort

        Try
            ' Only the Original column is custom-sorted; for other columns Handled stays False and
            ' the grid's default sort applies.
            If e.Column.FieldName = "Original" Then
                e.Handled = True
                ' Digit runs are padded before comparing. "Clip 2.mkv" and "Clip 10.mkv" become
                ' "Clip 0000000002.mkv" and "Clip 0000000010.mkv", so 2 sorts before 10 instead of
                ' after it.
                e.Result = Comparer.Default.Compare(DoRegexFileNameString(e.Value1), DoRegexFileNameString(e.Value2))
            End If

        Catch ex As Exception

        End Try
        Return

    End Sub
    Private Function DoRegexFileNameString(pS As String) As String
        Try
            ' Each run of digits is left-padded with zeros to 10 characters; runs already 10 or
            ' more digits long are left unchanged.
            Return Regex.Replace(pS, "\d+", Function(match) match.Value.PadLeft(10, "0"c))
        Catch ex As Exception
            ' If the first Replace throws, for example when the value passed in is Nothing, the
            ' same padding is retried on GetString(pS).
            Return Regex.Replace(GetString(pS), "\d+", Function(match) match.Value.PadLeft(10, "0"c))
        End Try
    End Function
    Private Sub gridView1_GroupRowCollapsing(sender As Object, e As RowAllowEventArgs) Handles GridView1.GroupRowCollapsing
        ' Collapsing is refused for every group row, so groups always stay expanded.
        e.Allow = False
    End Sub
    Private Sub gridView1_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles GridView1.CustomColumnDisplayText
        ' Skipped during a live resize; ResizeEnd invalidates the grid, so the text is applied on
        ' the next repaint.
        If _Resizing Then
            Return
        End If
        Try
            If e.Column.FieldName = "Year" Then
                ' Any Year that GetInt converts to 0 is displayed as empty text, while other
                ' values keep their normal display.
                Dim i As Integer = GetInt(e.Value)
                If i = 0 Then
                    e.DisplayText = String.Empty
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
