' Sets up a DevExpress form that lists audio files and their chapters in a grid so they can be
' tagged and converted. The constructor reads configuration, sizes the thread limit and works out
' a DPI scale factor. Load restores saved settings, builds the mdtFiles DataTable, binds it to
' GridControl1 and hands the same table to a MatroskaHelper, so rows the helper adds appear in the
' grid. It then formats the bound columns, adds three unbound columns whose values come from
' UpdateUnboundColumn, and attaches the tag editor and GridHelper to the same GridView1.
' TextScaleFactor and _UseArtistInFileName are set in the constructor because Load relies on them.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports VelsaVo
Imports TaggingApp.IsolatedStorage
Imports Hqub.MusicBrainz.Entities
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports NAudio.Flac
Imports TagLib.Riff

Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Declared WithEvents, as are the helpers below, so this class can handle their events with
    ''' Handles clauses; this worker is created when the form is constructed.
    ''' </summary>
    Private WithEvents _BGWorker As New clsBGWorker
    ''' <summary>
    ''' Stays Nothing until Load creates it around mdtFiles, so event handlers and calls that use it
    ''' must not run before Load.
    ''' </summary>
    Private WithEvents oMatroskaHelper As MatroskaHelper
    Private WithEvents oFileConversions As clsFileConversions = New clsFileConversions
    ''' <summary>
    ''' Created in Load around GridView1, after that view's columns have been set up.
    ''' </summary>
    Private WithEvents oGridHelper As GridHelper
    Private WithEvents frmMpegHDecoder As frmMpegH
    Private _ImportFile As String = ""
    Private _UseFFMpeg As Boolean = True
    ''' <summary>
    ''' Holds one of the modes named in the trailing comment; it starts empty.
    ''' </summary>
    Private _OutputMode As String = ""          'converttoFLAC, CovertToMP4, use NativeAudio
    Private _InputFileExtension As String = ""   '.MKA or .MP3 or .MP4 etc
    Private _LastNativeOutputExtension As String = ""   '.M4A, .MP3
    Private _ConvertMKVtoMP4 As Boolean = False
    Private _ConvertMKVtoWAV As Boolean = False
    Private _FLACSampleRate As Integer = 0
    ''' <summary>
    ''' The default of 5 matches the fallback that GetPreferenceSettings uses when
    ''' MKVToFLACCompressionLevel is not stored.
    ''' </summary>
    Private _FLACCompressionLevel As Integer = 5
    Private _UseJRiverXMLfiles As Boolean = False
    Private _TagMKVfiles As Boolean = False
    Private _UseArtistInFileName As Boolean = False
    ''' <summary>
    ''' Filled from the LastMVKVAudioExtractOutput setting, falling back to "FLAC", and copied into
    ''' cboOutputFormat.
    ''' </summary>
    Private _LastOutputType As String = ""


    Private mNoOfChaptersInMKV As Integer = 0
    ''' <summary>
    ''' A flag that starts False on every new form.
    ''' </summary>
    Private mCancelProcessing As Boolean = False


    ''' <summary>
    ''' Declared WithEvents but not created in this code, so it is Nothing until it is assigned.
    ''' </summary>
    Private WithEvents MusicBrainzLookup As clsMusicBrainz

    Private _IsVariousArtists As Boolean = False
    Private _IsDoingWebSearch As Boolean = False
    Private _IsLoading As Boolean = False
    Private _SelectedReleaseID As String = ""
    Private _ArtistsList As New List(Of ArtistMBInfo)
    Private _LastArtistID As String = ""
    Private _ArtistID As String = ""
    Private mArtist As String = ""
    ''' <summary>
    ''' Created together with the form, so it is never Nothing, even before any lookup runs.
    ''' </summary>
    Private _MKVAlbumTags As New clsMKVAlbumTags

    Private _Artist As String = ""
    Private _Album As String = ""
    Private _Year As String = ""
    Private _Genre As String = ""
    Private _SourceMKVFileHasBeenTagged As Boolean = False



    ''' <summary>
    ''' Starts False; nothing in this code sets it.
    ''' </summary>
    Private _SourceIsMPEGH As Boolean = False

    ''' <summary>
    ''' Reads its settings before Load runs, so the values stored in the fields here are ready when
    ''' Load hands them to the tag editor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Settings are looked up by Application.ProductName, so every form that uses the same
        ' product name shares one settings store.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
        _UseArtistInFileName = ConfigManager.ReadBoolean("UseArtistInFileName", False)
        gCellUpdateFromTagEditorMode = ConfigManager.Read("CellUpdateFromTagEditorMode", "")

        GridControl1.ForceInitialize()
        ' The thread limit follows the logical processor count, for example 8 on an eight-thread
        ' machine.
        mMaxNoOfThreads = Environment.ProcessorCount

        ' Opens cell editors on a single click instead of the default behavior.
        GridView1.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Click
        btnGetArtwork.Enabled = False

        ' Keyed by Integer, the same type as the MatroskaFileID column built in Load.
        _MatroskaFilesList = New Dictionary(Of Integer, MatroskaFile)


        Try
            '	there's gotta be a graceful way to abstract this notion of text scale factor into core ui
            Dim ctl As Control = GridControl1
            ' Scales fixed column widths to the monitor: at 144 DPI the factor is 144 / 96 = 1.5,
            ' so the 40-pixel Year column becomes 60. If reading DeviceDpi throws, the factor
            ' falls back to 1 and widths stay unscaled.
            TextScaleFactor = (ctl.DeviceDpi / 96)
        Catch ex As Exception
            TextScaleFactor = 1
        End Try

    End Sub

    ''' <summary>
    ''' Tells DevExpress to show the form only after initialization has finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property


    Private Sub frmConvertMKVtoFLAC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores the saved form layout before the preference values are read.
        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()  'don't ignore the LAstFolderSelected, want to default to last used folder


        GridControl1.ForceInitialize()
        Dim dcc As DataColumnCollection

        ' Each Load replaces mdtFiles with a new table. The column names are looked up again by
        ' string in the GridView1 block below, so a renamed column here, including the spelling
        ' "ChapertUID", must be renamed there as well.
        mdtFiles = New DataTable
        dcc = mdtFiles.Columns
        dcc.Add("Original", GetType(String))
        dcc.Add("NewName", GetType(String))    'this stores the FULL pathname of the file
        dcc.Add("Type", GetType(String))
        dcc.Add("Folder", GetType(String))
        dcc.Add("Artist", GetType(String))
        dcc.Add("Title", GetType(String))
        dcc.Add("Album", GetType(String))
        dcc.Add("AlbumArtist", GetType(String))
        dcc.Add("Year", GetType(String))
        dcc.Add("Genre", GetType(String))
        dcc.Add("Comment", GetType(String))
        dcc.Add("Duration", GetType(String))
        dcc.Add("Track", GetType(String))
        dcc.Add("TrackCount", GetType(String))
        dcc.Add("Disc", GetType(String))
        dcc.Add("DiscCount", GetType(String))  'total no of Discs in Set
        dcc.Add("DiscSubTitle", GetType(String))
        dcc.Add("Remixed", GetType(String))
        dcc.Add("MUSICBRAINZ_ArtistID", GetType(String))
        dcc.Add("MUSICBRAINZ_AlbumArtistID", GetType(String))
        dcc.Add("MUSICBRAINZ_AlbumID", GetType(String))
        dcc.Add("MUSICBRAINZ_ReleaseGroupID", GetType(String))
        ' StartTime holds a TimeSpan for display, while StartTimeDec and EndTimeDec keep chapter
        ' bounds as Decimal values.
        dcc.Add("StartTime", GetType(TimeSpan))
        dcc.Add("Cover", GetType(Byte()))
        dcc.Add("IsChapter", GetType(Boolean))
        dcc.Add("MatroskaFileID", GetType(Integer))
        dcc.Add("NoOfChapters", GetType(Integer))
        dcc.Add("ChapertUID", GetType(String))
        dcc.Add("ChapterIndex", GetType(Integer))
        dcc.Add("StartTimeDec", GetType(Decimal))
        dcc.Add("EndTimeDec", GetType(Decimal))


        ' Binding makes the grid create one column per DataTable column, so the
        ' GridView1.Columns("...") lookups below only work after this line.
        GridControl1.DataSource = mdtFiles

        ' The helper gets the same DataTable instance, so rows it adds or edits show up in the
        ' grid directly; the track separator comes from the global setting.
        oMatroskaHelper = New VelsaVo.MatroskaHelper With {.UIDataTable = mdtFiles, .FileNameTrackSeparator = gFilenameTrackSeparator}


        ' Widths without TextScaleFactor are left to ColumnAutoWidth to stretch, while the
        ' fixed-width columns are scaled by DPI.
        With GridView1
            .Columns("Original").Width = 170
            .Columns("Original").Caption = "File Name"
            .Columns("Original").OptionsColumn.ReadOnly = True
            .Columns("NewName").Width = 170
            .Columns("NewName").Caption = "Proposed (New) File Name"
            .Columns("Folder").Visible = False
            .Columns("Folder").OptionsColumn.ReadOnly = True
            .Columns("Folder").OptionsColumn.AllowShowHide = False
            .Columns("Artist").Width = 160
            .Columns("Title").Width = 200
            .Columns("Album").Width = 190
            .Columns("AlbumArtist").Width = 160
            .Columns("Genre").Width = 80
            .Columns("Comment").Width = 80

            .Columns("Year").Width = 40.0 * TextScaleFactor
            .Columns("Year").OptionsColumn.FixedWidth = True
            .Columns("Year").OptionsColumn.AllowSize = False
            .Columns("Year").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .Columns("Year").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            .Columns("DiscSubTitle").Visible = False
            .Columns("DiscSubTitle").Caption = "DiscTitle"

            .Columns("Duration").Visible = True
            .Columns("Duration").OptionsColumn.ReadOnly = True
            .Columns("Duration").OptionsColumn.FixedWidth = True
            .Columns("Duration").Width = 60.0 * TextScaleFactor
            .Columns("Duration").MaxWidth = 70.0 * TextScaleFactor
            .Columns("Duration").MinWidth = 65.0 * TextScaleFactor
            .Columns("Duration").OptionsColumn.AllowSize = False

            .Columns("StartTime").Visible = False
            .Columns("StartTime").Caption = "Start (mm:ss:ms)"
            .Columns("StartTime").OptionsColumn.ReadOnly = True

            .Columns("Remixed").Visible = False
            .Columns("Type").Visible = False
            .Columns("Type").Width = 40.0 * TextScaleFactor
            .Columns("Type").OptionsColumn.FixedWidth = True
            .Columns("Type").OptionsColumn.AllowSize = False
            .Columns("Type").OptionsColumn.ReadOnly = True
            .Columns("Type").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .Columns("Type").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

            .Columns("Track").Visible = False
            .Columns("Track").OptionsColumn.AllowShowHide = False
            .Columns("TrackCount").Visible = False
            .Columns("TrackCount").OptionsColumn.AllowShowHide = False
            .Columns("Disc").Visible = False
            .Columns("Disc").OptionsColumn.AllowShowHide = False
            .Columns("DiscCount").Visible = False
            .Columns("DiscCount").OptionsColumn.AllowShowHide = False

            .Columns("MUSICBRAINZ_ArtistID").Visible = False
            .Columns("MUSICBRAINZ_ArtistID").Caption = "ArtistID"
            .Columns("MUSICBRAINZ_AlbumArtistID").Visible = False
            .Columns("MUSICBRAINZ_AlbumArtistID").Caption = "AlbumArtistID"
            .Columns("MUSICBRAINZ_AlbumID").Visible = False
            .Columns("MUSICBRAINZ_AlbumID").Caption = "AlbumID"
            .Columns("MUSICBRAINZ_ReleaseGroupID").Visible = False
            .Columns("MUSICBRAINZ_ReleaseGroupID").Caption = "ReleaseGroupID"

            ' Cover holds image bytes but is hidden and removed from the customization form, so
            ' users cannot bring it back.
            .Columns("Cover").Visible = False    'only need cover if compiling, therefore hide for now
            .Columns("Cover").OptionsColumn.ReadOnly = True
            .Columns("Cover").OptionsColumn.FixedWidth = True
            .Columns("Cover").OptionsColumn.AllowSize = False
            .Columns("Cover").OptionsColumn.ShowInCustomizationForm = False
            .Columns("Cover").OptionsColumn.AllowShowHide = False
            .Columns("Cover").Caption = ""                                  ' this allows the gridcell to (initially) show the BrokenImage

            ' These bookkeeping columns carry chapter and file links for each row; AllowShowHide =
            ' False keeps users from showing them.
            .Columns("IsChapter").Visible = False
            .Columns("IsChapter").OptionsColumn.ReadOnly = True
            .Columns("IsChapter").OptionsColumn.AllowShowHide = False

            .Columns("MatroskaFileID").Visible = False
            .Columns("MatroskaFileID").OptionsColumn.ReadOnly = True
            .Columns("MatroskaFileID").OptionsColumn.AllowShowHide = False
            .Columns("NoOfChapters").Visible = False
            .Columns("NoOfChapters").OptionsColumn.ReadOnly = True
            .Columns("NoOfChapters").OptionsColumn.AllowShowHide = False
            .Columns("ChapterIndex").Visible = False
            .Columns("ChapterIndex").OptionsColumn.ReadOnly = True
            .Columns("ChapterIndex").OptionsColumn.AllowShowHide = False
            .Columns("ChapertUID").Visible = False
            .Columns("ChapertUID").OptionsColumn.ReadOnly = True
            .Columns("ChapertUID").OptionsColumn.AllowShowHide = False
            .Columns("StartTimeDec").Visible = False
            .Columns("StartTimeDec").OptionsColumn.ReadOnly = True
            .Columns("StartTimeDec").OptionsColumn.AllowShowHide = False
            .Columns("EndTimeDec").Visible = False
            .Columns("EndTimeDec").OptionsColumn.ReadOnly = True
            .Columns("EndTimeDec").OptionsColumn.AllowShowHide = False
        End With


        'Add some NON Databound columns to the grid
        ' DiscNo (only visible when a TrackNo has a contains a "."
        'TrackNo (this is the track NO to write to file)
        ' these will be displayed in "meaningful" order
        GridView1.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn() With {.FieldName = "Icon", .UnboundDataType = GetType(String), .Visible = True})
        ' Icon is put first with VisibleIndex 0, and its width equals the row height times the
        ' scale factor so that it forms a square cell.
        With GridView1.Columns("Icon")
            .OptionsColumn.ShowCaption = False
            .OptionsColumn.ReadOnly = True
            .VisibleIndex = 0
            .Width = GridView1.RowHeight * TextScaleFactor
            .OptionsColumn.FixedWidth = True
            .OptionsColumn.AllowSize = False
        End With

        ' Using the current visible column count as VisibleIndex puts TrackNo after every column
        ' that is visible at this point.
        GridView1.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn() With {.FieldName = "TrackNo", .UnboundDataType = GetType(String), .Visible = True})
        With GridView1.Columns("TrackNo")
            .Caption = "Track"
            .OptionsColumn.ReadOnly = True
            .VisibleIndex = GridView1.VisibleColumns.Count
            .Width = 50 * TextScaleFactor
            .OptionsColumn.FixedWidth = True
            .OptionsColumn.AllowSize = False
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        End With



        ' In DevExpress, giving a column a non-negative VisibleIndex makes it visible, so the
        ' later Visible = False is what keeps DiscNo hidden until it is needed.
        GridView1.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn() With {.FieldName = "DiscNo", .UnboundDataType = GetType(String), .Visible = False})
        With GridView1.Columns("DiscNo")
            .Caption = "Disc"
            .OptionsColumn.ReadOnly = True
            .VisibleIndex = GridView1.VisibleColumns.Count + 1
            .Visible = False
            .Width = 50 * TextScaleFactor
            .OptionsColumn.FixedWidth = True
            .OptionsColumn.AllowSize = False
            .AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            .AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        End With

        With GridView1
            .OptionsView.ColumnAutoWidth = True
            ' Allows rows to be added and lets users select several whole rows at once.
            .OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.True
            .OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
            .OptionsView.ColumnAutoWidth = True
        End With


        ' The tag editor works on the same GridView1 and gets the artist-in-filename flag and the
        ' cell update mode read in the constructor.
        With UcntrlTagEditor1
            .GridView = Me.GridView1
            .UseArtistInFileName = _UseArtistInFileName
            .GridCellUpdateFromTagEditorMode = gCellUpdateFromTagEditorMode
        End With
        ' Created only after the columns are final, so the helper sees the full column set.
        oGridHelper = New GridHelper(GridView1)

        ' Supplies the values of the Icon, TrackNo and DiscNo columns, because an unbound column
        ' has no DataTable field to read from.
        AddHandler GridView1.CustomUnboundColumnData, AddressOf UpdateUnboundColumn


        ' Lets files be dropped onto the grid, then sets the starting enabled state of the
        ' controls.
        GridControl1.AllowDrop = True
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Loads the last folder, FLAC compression level, JRiver XML and MKV tagging flags, and the
    ''' last output format. The trimmed format is written into cboOutputFormat so the combo shows
    ''' the previous choice. The optional parameter is not read here.
    ''' </summary>
    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)

        _LastFolderSelected = ConfigManager.Read("LastMKVAudioFolder", "")
        _FLACCompressionLevel = ConfigManager.ReadInteger("MKVToFLACCompressionLevel", 5)
        _UseJRiverXMLfiles = ConfigManager.ReadBoolean("UseJRiverXMLfiles", False)
        _TagMKVfiles = ConfigManager.ReadBoolean("TagMKVfiles", False)
        _LastOutputType = ConfigManager.Read("LastMVKVAudioExtractOutput", "FLAC")
        cboOutputFormat.Text = _LastOutputType.Trim

    End Sub


End Class
