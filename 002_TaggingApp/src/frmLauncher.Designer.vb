<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLauncher))
        alertControl1 = New DevExpress.XtraBars.Alerter.AlertControl(components)
        btnMusicVidTools = New DevExpress.XtraEditors.SimpleButton()
        btnFileCopier = New DevExpress.XtraEditors.SimpleButton()
        btnResample = New DevExpress.XtraEditors.SimpleButton()
        btnPlayList = New DevExpress.XtraEditors.SimpleButton()
        Label1 = New DevExpress.XtraEditors.LabelControl()
        Label2 = New DevExpress.XtraEditors.LabelControl()
        Label3 = New DevExpress.XtraEditors.LabelControl()
        GroupBoxAudio = New DevExpress.XtraEditors.GroupControl()
        LabelControl11 = New DevExpress.XtraEditors.LabelControl()
        btnMPHDecoder = New DevExpress.XtraEditors.SimpleButton()
        LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        btnAtmosHelper = New DevExpress.XtraEditors.SimpleButton()
        btnMergeSplitAudio = New DevExpress.XtraEditors.SimpleButton()
        LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        LabelControl10 = New DevExpress.XtraEditors.LabelControl()
        btnChannelDelay = New DevExpress.XtraEditors.SimpleButton()
        LabelControl9 = New DevExpress.XtraEditors.LabelControl()
        btnChannelSplitMerge = New DevExpress.XtraEditors.SimpleButton()
        LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        btnVolumes = New DevExpress.XtraEditors.SimpleButton()
        LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        ctnPentoTags = New DevExpress.XtraEditors.SimpleButton()
        Label5 = New DevExpress.XtraEditors.LabelControl()
        btnRename = New DevExpress.XtraEditors.SimpleButton()
        LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        btnAudioBatchCreation = New DevExpress.XtraEditors.SimpleButton()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Label11 = New DevExpress.XtraEditors.LabelControl()
        btnGetAudioFromMKV = New DevExpress.XtraEditors.SimpleButton()
        btnRemix = New DevExpress.XtraEditors.SimpleButton()
        Label4 = New DevExpress.XtraEditors.LabelControl()
        LabelControl8 = New DevExpress.XtraEditors.LabelControl()
        btnMergeMKVandAudio = New DevExpress.XtraEditors.SimpleButton()
        Label7 = New DevExpress.XtraEditors.LabelControl()
        btnScrape = New DevExpress.XtraEditors.SimpleButton()
        btnSplitAndRename = New DevExpress.XtraEditors.SimpleButton()
        Label8 = New DevExpress.XtraEditors.LabelControl()
        GroupBoxVideo = New DevExpress.XtraEditors.GroupControl()
        Label6 = New DevExpress.XtraEditors.LabelControl()
        btnBatchSplitMKVs = New DevExpress.XtraEditors.SimpleButton()
        btnCreateChapters = New DevExpress.XtraEditors.SimpleButton()
        Label9 = New DevExpress.XtraEditors.LabelControl()
        GroupBoxAudioAndVideo = New DevExpress.XtraEditors.GroupControl()
        btnRenameAudioFiles = New DevExpress.XtraEditors.SimpleButton()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(components)
        BarManager1 = New DevExpress.XtraBars.BarManager(components)
        Bar2 = New DevExpress.XtraBars.Bar()
        BaBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        barBtnAbout = New DevExpress.XtraBars.BarButtonItem()
        bbtnHelp = New DevExpress.XtraBars.BarButtonItem()
        btnCheckForUpdate = New DevExpress.XtraBars.BarButtonItem()
        barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        barBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        SkinBarSubItem1 = New DevExpress.XtraBars.SkinBarSubItem()
        BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(components)
        StackPanel1 = New DevExpress.Utils.Layout.StackPanel()
        PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        lblVersionNumber = New DevExpress.XtraEditors.LabelControl()
        btnExit = New DevExpress.XtraEditors.SimpleButton()
        btnHarvest = New DevExpress.XtraEditors.SimpleButton()
        XtraScrollableControl1 = New DevExpress.XtraEditors.XtraScrollableControl()
        CType(GroupBoxAudio, ComponentModel.ISupportInitialize).BeginInit()
        GroupBoxAudio.SuspendLayout()
        CType(GroupBoxVideo, ComponentModel.ISupportInitialize).BeginInit()
        GroupBoxVideo.SuspendLayout()
        CType(GroupBoxAudioAndVideo, ComponentModel.ISupportInitialize).BeginInit()
        GroupBoxAudioAndVideo.SuspendLayout()
        CType(BarManager1, ComponentModel.ISupportInitialize).BeginInit()
        CType(StackPanel1, ComponentModel.ISupportInitialize).BeginInit()
        StackPanel1.SuspendLayout()
        CType(PanelControl1, ComponentModel.ISupportInitialize).BeginInit()
        PanelControl1.SuspendLayout()
        XtraScrollableControl1.SuspendLayout()
        SuspendLayout()
        ' 
        ' alertControl1
        ' 
        alertControl1.HtmlTemplate.Styles = resources.GetString("alertControl1.HtmlTemplate.Styles")
        alertControl1.HtmlTemplate.Template = resources.GetString("alertControl1.HtmlTemplate.Template")
        ' 
        ' btnMusicVidTools
        ' 
        btnMusicVidTools.Location = New Point(6, 84)
        btnMusicVidTools.Name = "btnMusicVidTools"
        btnMusicVidTools.Size = New Size(136, 23)
        btnMusicVidTools.TabIndex = 4
        btnMusicVidTools.Text = "Batch Creation Tools"
        ' 
        ' btnFileCopier
        ' 
        btnFileCopier.Location = New Point(6, 112)
        btnFileCopier.Name = "btnFileCopier"
        btnFileCopier.Size = New Size(136, 23)
        btnFileCopier.TabIndex = 7
        btnFileCopier.Text = "Media File Manager"
        ' 
        ' btnResample
        ' 
        btnResample.Location = New Point(6, 55)
        btnResample.Name = "btnResample"
        btnResample.Size = New Size(136, 23)
        btnResample.TabIndex = 9
        btnResample.Text = "Resample"
        ' 
        ' btnPlayList
        ' 
        btnPlayList.Location = New Point(6, 84)
        btnPlayList.Name = "btnPlayList"
        btnPlayList.Size = New Size(136, 23)
        btnPlayList.TabIndex = 6
        btnPlayList.Text = "Play List Editor"
        ' 
        ' Label1
        ' 
        Label1.Location = New Point(149, 89)
        Label1.Name = "Label1"
        Label1.Size = New Size(486, 13)
        Label1.TabIndex = 43
        Label1.Text = "Scrape, Create NFO (XML), CUE files or M3U Playlists for All Music Concerts/Video folders (all at once)"
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(150, 89)
        Label2.Name = "Label2"
        Label2.Size = New Size(330, 13)
        Label2.TabIndex = 44
        Label2.Text = "Create and Edit M3U Playlist files for both Audio and Music Video files"
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(149, 117)
        Label3.Name = "Label3"
        Label3.Size = New Size(435, 13)
        Label3.TabIndex = 45
        Label3.Text = "Create a List of all Media files from multiple Sources, Copy selected files to another disc etc"
        ' 
        ' GroupBoxAudio
        ' 
        GroupBoxAudio.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBoxAudio.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupBoxAudio.AppearanceCaption.Options.UseFont = True
        GroupBoxAudio.AutoSizeMode = AutoSizeMode.GrowAndShrink
        GroupBoxAudio.Controls.Add(LabelControl11)
        GroupBoxAudio.Controls.Add(btnMPHDecoder)
        GroupBoxAudio.Controls.Add(LabelControl5)
        GroupBoxAudio.Controls.Add(btnAtmosHelper)
        GroupBoxAudio.Controls.Add(btnMergeSplitAudio)
        GroupBoxAudio.Controls.Add(LabelControl3)
        GroupBoxAudio.Controls.Add(LabelControl10)
        GroupBoxAudio.Controls.Add(btnChannelDelay)
        GroupBoxAudio.Controls.Add(LabelControl9)
        GroupBoxAudio.Controls.Add(btnChannelSplitMerge)
        GroupBoxAudio.Controls.Add(LabelControl7)
        GroupBoxAudio.Controls.Add(btnVolumes)
        GroupBoxAudio.Controls.Add(LabelControl6)
        GroupBoxAudio.Controls.Add(ctnPentoTags)
        GroupBoxAudio.Controls.Add(Label5)
        GroupBoxAudio.Controls.Add(btnRename)
        GroupBoxAudio.Controls.Add(LabelControl4)
        GroupBoxAudio.Controls.Add(btnAudioBatchCreation)
        GroupBoxAudio.Controls.Add(LabelControl2)
        GroupBoxAudio.Controls.Add(Label11)
        GroupBoxAudio.Controls.Add(btnGetAudioFromMKV)
        GroupBoxAudio.Controls.Add(btnRemix)
        GroupBoxAudio.Controls.Add(Label4)
        GroupBoxAudio.Controls.Add(btnResample)
        GroupBoxAudio.Location = New Point(10, 325)
        GroupBoxAudio.Name = "GroupBoxAudio"
        GroupBoxAudio.Size = New Size(660, 366)
        GroupBoxAudio.TabIndex = 52
        GroupBoxAudio.Text = "Audio Tools:"
        ' 
        ' LabelControl11
        ' 
        LabelControl11.Location = New Point(150, 342)
        LabelControl11.Name = "LabelControl11"
        LabelControl11.Size = New Size(251, 13)
        LabelControl11.TabIndex = 85
        LabelControl11.Text = "Decode MPEG-H Audio in .MP4 or .M4A files to WAV."
        ' 
        ' btnMPHDecoder
        ' 
        btnMPHDecoder.Location = New Point(6, 338)
        btnMPHDecoder.Name = "btnMPHDecoder"
        btnMPHDecoder.Size = New Size(136, 23)
        btnMPHDecoder.TabIndex = 84
        btnMPHDecoder.Text = "MPEG-H Decoder"
        ' 
        ' LabelControl5
        ' 
        LabelControl5.Location = New Point(150, 315)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Size(466, 13)
        LabelControl5.TabIndex = 83
        LabelControl5.Text = "Create Atmos® Master File Sets from multichannel interleaved WAV files. Decode Atmos to WAV."
        ' 
        ' btnAtmosHelper
        ' 
        btnAtmosHelper.Location = New Point(6, 310)
        btnAtmosHelper.Name = "btnAtmosHelper"
        btnAtmosHelper.Size = New Size(136, 23)
        btnAtmosHelper.TabIndex = 82
        btnAtmosHelper.Text = "MMH Atmos Helper"
        ' 
        ' btnMergeSplitAudio
        ' 
        btnMergeSplitAudio.Location = New Point(6, 198)
        btnMergeSplitAudio.Name = "btnMergeSplitAudio"
        btnMergeSplitAudio.Size = New Size(136, 23)
        btnMergeSplitAudio.TabIndex = 52
        btnMergeSplitAudio.Text = "Join or Split Audio"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Location = New Point(150, 202)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(337, 13)
        LabelControl3.TabIndex = 53
        LabelControl3.Text = "Join or Split WAV, W64 or FLAC files. Join m4A files. Create CUE files. "
        ' 
        ' LabelControl10
        ' 
        LabelControl10.Location = New Point(150, 147)
        LabelControl10.Name = "LabelControl10"
        LabelControl10.Size = New Size(337, 13)
        LabelControl10.TabIndex = 81
        LabelControl10.Text = "Edit Channel Alignment/Delay in multichannel files (FLAC, WAV or DSF)"
        ' 
        ' btnChannelDelay
        ' 
        btnChannelDelay.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnChannelDelay.Location = New Point(8, 141)
        btnChannelDelay.Name = "btnChannelDelay"
        btnChannelDelay.Size = New Size(136, 23)
        btnChannelDelay.TabIndex = 80
        btnChannelDelay.Text = "Channel Delay"
        ' 
        ' LabelControl9
        ' 
        LabelControl9.Location = New Point(150, 175)
        LabelControl9.Name = "LabelControl9"
        LabelControl9.Size = New Size(367, 13)
        LabelControl9.TabIndex = 77
        LabelControl9.Text = "Split MCH files into Mono Channel files. Merge Mono files to create MCH files."
        ' 
        ' btnChannelSplitMerge
        ' 
        btnChannelSplitMerge.Location = New Point(6, 170)
        btnChannelSplitMerge.Name = "btnChannelSplitMerge"
        btnChannelSplitMerge.Size = New Size(136, 23)
        btnChannelSplitMerge.TabIndex = 76
        btnChannelSplitMerge.Text = "Channel Split && Merge"
        ' 
        ' LabelControl7
        ' 
        LabelControl7.Location = New Point(150, 90)
        LabelControl7.Name = "LabelControl7"
        LabelControl7.Size = New Size(505, 13)
        LabelControl7.TabIndex = 74
        LabelControl7.Text = "Edit Channel Volume (Gain) for FLAC && WAV. View DR && Waveforms (FLAC, WAV, DSF, M4A, MKA && MKV)"
        ' 
        ' btnVolumes
        ' 
        btnVolumes.Location = New Point(6, 84)
        btnVolumes.Name = "btnVolumes"
        btnVolumes.Size = New Size(136, 23)
        btnVolumes.TabIndex = 73
        btnVolumes.Text = "Channel Volume"
        ' 
        ' LabelControl6
        ' 
        LabelControl6.Location = New Point(150, 259)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Size(484, 13)
        LabelControl6.TabIndex = 72
        LabelControl6.Text = "Batch Tag Penteo MCH FLACs. Copy Tags from input files && rename Output files. Add Quad silent ch."
        ' 
        ' ctnPentoTags
        ' 
        ctnPentoTags.Location = New Point(6, 254)
        ctnPentoTags.Name = "ctnPentoTags"
        ctnPentoTags.Size = New Size(136, 23)
        ctnPentoTags.TabIndex = 68
        ctnPentoTags.Text = "Update Penteo Files"
        ' 
        ' Label5
        ' 
        Label5.Location = New Point(150, 286)
        Label5.Name = "Label5"
        Label5.Size = New Size(435, 13)
        Label5.TabIndex = 47
        Label5.Text = "Restructure Audio files from single: 'Artist - Album' folders to: 'Artist\Album' folders for Kodi"
        ' 
        ' btnRename
        ' 
        btnRename.Location = New Point(6, 282)
        btnRename.Name = "btnRename"
        btnRename.Size = New Size(136, 23)
        btnRename.TabIndex = 10
        btnRename.Text = "Rename Audio Folders"
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Location = New Point(150, 231)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Size(498, 13)
        LabelControl4.TabIndex = 69
        LabelControl4.Text = "Analyze && update ReplayGain;  Update/Report Cover Art; Report Disc Art && DR; Report Musicbrainz IDs"
        ' 
        ' btnAudioBatchCreation
        ' 
        btnAudioBatchCreation.Location = New Point(6, 226)
        btnAudioBatchCreation.Name = "btnAudioBatchCreation"
        btnAudioBatchCreation.Size = New Size(136, 23)
        btnAudioBatchCreation.TabIndex = 68
        btnAudioBatchCreation.Text = "Batch Audio Tools "
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(150, 118)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(501, 13)
        LabelControl2.TabIndex = 51
        LabelControl2.Text = "Edit Channel Layout, Add Silent Channel(s) to Quad (4.0 to 5.0 or 5.1), Remove Channels, Invert Phase"
        ' 
        ' Label11
        ' 
        Label11.Location = New Point(150, 31)
        Label11.Name = "Label11"
        Label11.Size = New Size(480, 13)
        Label11.TabIndex = 49
        Label11.Text = "Split MKV/MKA into Audio files by chapter, convert audio files && Tag (lookup releases on MusicBrainz)"
        ' 
        ' btnGetAudioFromMKV
        ' 
        btnGetAudioFromMKV.Location = New Point(6, 26)
        btnGetAudioFromMKV.Name = "btnGetAudioFromMKV"
        btnGetAudioFromMKV.Size = New Size(136, 23)
        btnGetAudioFromMKV.TabIndex = 8
        btnGetAudioFromMKV.Text = "Extract Audio from MKV"
        ' 
        ' btnRemix
        ' 
        btnRemix.Location = New Point(6, 112)
        btnRemix.Name = "btnRemix"
        btnRemix.Size = New Size(136, 23)
        btnRemix.TabIndex = 50
        btnRemix.Text = "Remix Channel Layout"
        ' 
        ' Label4
        ' 
        Label4.Location = New Point(150, 60)
        Label4.Name = "Label4"
        Label4.Size = New Size(338, 13)
        Label4.TabIndex = 46
        Label4.Text = "Resample Audio files (stereo or multichannel - FLAC, WAV && W64 only)"
        ' 
        ' LabelControl8
        ' 
        LabelControl8.Location = New Point(148, 146)
        LabelControl8.Name = "LabelControl8"
        LabelControl8.Size = New Size(361, 13)
        LabelControl8.TabIndex = 75
        LabelControl8.Text = "Merge MKV/MP4 video && FLAC/WAV audio files to create new MKV/MP4 files"
        ' 
        ' btnMergeMKVandAudio
        ' 
        btnMergeMKVandAudio.Location = New Point(6, 141)
        btnMergeMKVandAudio.Name = "btnMergeMKVandAudio"
        btnMergeMKVandAudio.Size = New Size(136, 23)
        btnMergeMKVandAudio.TabIndex = 69
        btnMergeMKVandAudio.Text = "Merge Video && FLAC files"
        ' 
        ' Label7
        ' 
        Label7.Location = New Point(148, 60)
        Label7.Name = "Label7"
        Label7.Size = New Size(452, 13)
        Label7.TabIndex = 54
        Label7.Text = "Scrape a single Concert Video folder to get Poster and Fanart and/or Create NFO files for Kodi"
        ' 
        ' btnScrape
        ' 
        btnScrape.Location = New Point(6, 55)
        btnScrape.Name = "btnScrape"
        btnScrape.Size = New Size(136, 23)
        btnScrape.TabIndex = 3
        btnScrape.Text = "Scrape a Concert Folder"
        ' 
        ' btnSplitAndRename
        ' 
        btnSplitAndRename.Location = New Point(6, 26)
        btnSplitAndRename.Name = "btnSplitAndRename"
        btnSplitAndRename.Size = New Size(136, 23)
        btnSplitAndRename.TabIndex = 1
        btnSplitAndRename.Text = "Split && Rename Concerts"
        ' 
        ' Label8
        ' 
        Label8.Location = New Point(148, 31)
        Label8.Name = "Label8"
        Label8.Size = New Size(466, 13)
        Label8.TabIndex = 56
        Label8.Text = "Split MKV video file into Chapters, Rename Concert Chapter files (lookup releases on MusicBrainz)"
        ' 
        ' GroupBoxVideo
        ' 
        GroupBoxVideo.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupBoxVideo.AppearanceCaption.Options.UseFont = True
        GroupBoxVideo.AutoSizeMode = AutoSizeMode.GrowAndShrink
        GroupBoxVideo.Controls.Add(Label6)
        GroupBoxVideo.Controls.Add(btnBatchSplitMKVs)
        GroupBoxVideo.Controls.Add(btnScrape)
        GroupBoxVideo.Controls.Add(Label8)
        GroupBoxVideo.Controls.Add(btnMusicVidTools)
        GroupBoxVideo.Controls.Add(btnSplitAndRename)
        GroupBoxVideo.Controls.Add(Label1)
        GroupBoxVideo.Controls.Add(Label7)
        GroupBoxVideo.Dock = DockStyle.Left
        GroupBoxVideo.Location = New Point(10, 3)
        GroupBoxVideo.Name = "GroupBoxVideo"
        GroupBoxVideo.Size = New Size(660, 140)
        GroupBoxVideo.TabIndex = 57
        GroupBoxVideo.Text = "Concert Video Tools"
        ' 
        ' Label6
        ' 
        Label6.Location = New Point(148, 117)
        Label6.Name = "Label6"
        Label6.Size = New Size(485, 13)
        Label6.TabIndex = 60
        Label6.Text = "Batch Split MKV files with Chapters. Batch Join MKV, MKA, MP4 && M2TS (into Single file with Chapters)"
        ' 
        ' btnBatchSplitMKVs
        ' 
        btnBatchSplitMKVs.Location = New Point(6, 112)
        btnBatchSplitMKVs.Name = "btnBatchSplitMKVs"
        btnBatchSplitMKVs.Size = New Size(136, 23)
        btnBatchSplitMKVs.TabIndex = 59
        btnBatchSplitMKVs.Text = "Split && Join Media Files"
        ' 
        ' btnCreateChapters
        ' 
        btnCreateChapters.Location = New Point(6, 26)
        btnCreateChapters.Name = "btnCreateChapters"
        btnCreateChapters.Size = New Size(136, 23)
        btnCreateChapters.TabIndex = 5
        btnCreateChapters.Text = "Chapter Editor"
        ' 
        ' Label9
        ' 
        Label9.Location = New Point(148, 31)
        Label9.Name = "Label9"
        Label9.Size = New Size(507, 13)
        Label9.TabIndex = 43
        Label9.Text = "Chapter Editing && Tagging for MKV, MKA, MP4 or M4A files. Create CUE file. Change Default Audio stream"
        ' 
        ' GroupBoxAudioAndVideo
        ' 
        GroupBoxAudioAndVideo.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBoxAudioAndVideo.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupBoxAudioAndVideo.AppearanceCaption.Options.UseFont = True
        GroupBoxAudioAndVideo.AutoSizeMode = AutoSizeMode.GrowAndShrink
        GroupBoxAudioAndVideo.Controls.Add(btnRenameAudioFiles)
        GroupBoxAudioAndVideo.Controls.Add(LabelControl8)
        GroupBoxAudioAndVideo.Controls.Add(LabelControl1)
        GroupBoxAudioAndVideo.Controls.Add(btnCreateChapters)
        GroupBoxAudioAndVideo.Controls.Add(Label9)
        GroupBoxAudioAndVideo.Controls.Add(btnPlayList)
        GroupBoxAudioAndVideo.Controls.Add(btnMergeMKVandAudio)
        GroupBoxAudioAndVideo.Controls.Add(btnFileCopier)
        GroupBoxAudioAndVideo.Controls.Add(Label3)
        GroupBoxAudioAndVideo.Controls.Add(Label2)
        GroupBoxAudioAndVideo.Location = New Point(10, 149)
        GroupBoxAudioAndVideo.Name = "GroupBoxAudioAndVideo"
        GroupBoxAudioAndVideo.Size = New Size(660, 170)
        GroupBoxAudioAndVideo.TabIndex = 58
        GroupBoxAudioAndVideo.Text = "Audio and Video Tools:"
        ' 
        ' btnRenameAudioFiles
        ' 
        btnRenameAudioFiles.Location = New Point(6, 55)
        btnRenameAudioFiles.Name = "btnRenameAudioFiles"
        btnRenameAudioFiles.Size = New Size(136, 23)
        btnRenameAudioFiles.TabIndex = 46
        btnRenameAudioFiles.Text = "Tag && Rename"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(148, 60)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(441, 13)
        LabelControl1.TabIndex = 47
        LabelControl1.Text = "Tag && Rename media files (Supports MKV/MKA Tagging  and fetching Tags from MusicBrainz)"
        ' 
        ' DefaultLookAndFeel1
        ' 
        DefaultLookAndFeel1.LookAndFeel.SkinName = "WXI"
        ' 
        ' BarManager1
        ' 
        BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Bar2})
        BarManager1.DockControls.Add(barDockControlTop)
        BarManager1.DockControls.Add(barDockControlBottom)
        BarManager1.DockControls.Add(barDockControlLeft)
        BarManager1.DockControls.Add(barDockControlRight)
        BarManager1.Form = Me
        BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {barBtnPreferences, barBtnAbout, BarSubItem1, SkinBarSubItem1, BarSubItem2, BarButtonItem1, BarButtonItem2, BarButtonItem3, BarButtonItem4, BarButtonItem5, BarButtonItem6, BarButtonItem7, BarButtonItem8, BarButtonItem9, btnCheckForUpdate, BarButtonItem10, BaBtnPreferences, bbtnHelp})
        BarManager1.MainMenu = Bar2
        BarManager1.MaxItemId = 18
        ' 
        ' Bar2
        ' 
        Bar2.BarName = "Main menu"
        Bar2.DockCol = 0
        Bar2.DockRow = 0
        Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BaBtnPreferences), New DevExpress.XtraBars.LinkPersistInfo(barBtnAbout), New DevExpress.XtraBars.LinkPersistInfo(bbtnHelp), New DevExpress.XtraBars.LinkPersistInfo(btnCheckForUpdate), New DevExpress.XtraBars.LinkPersistInfo(BarSubItem2)})
        Bar2.OptionsBar.AllowQuickCustomization = False
        Bar2.OptionsBar.DrawDragBorder = False
        Bar2.OptionsBar.UseWholeRow = True
        Bar2.Text = "Main menu"
        ' 
        ' BaBtnPreferences
        ' 
        BaBtnPreferences.Caption = "Preferences"
        BaBtnPreferences.Id = 16
        BaBtnPreferences.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        BaBtnPreferences.ItemAppearance.Normal.Options.UseFont = True
        BaBtnPreferences.Name = "BaBtnPreferences"
        ' 
        ' barBtnAbout
        ' 
        barBtnAbout.Caption = "About"
        barBtnAbout.Id = 1
        barBtnAbout.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        barBtnAbout.ItemAppearance.Normal.Options.UseFont = True
        barBtnAbout.Name = "barBtnAbout"
        ' 
        ' bbtnHelp
        ' 
        bbtnHelp.Caption = "Help"
        bbtnHelp.Id = 17
        bbtnHelp.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        bbtnHelp.ItemAppearance.Normal.Options.UseFont = True
        bbtnHelp.Name = "bbtnHelp"
        ' 
        ' btnCheckForUpdate
        ' 
        btnCheckForUpdate.Caption = "Check For Updates"
        btnCheckForUpdate.Id = 14
        btnCheckForUpdate.ItemAppearance.Normal.Font = New Font("Tahoma", 9F)
        btnCheckForUpdate.ItemAppearance.Normal.Options.UseFont = True
        btnCheckForUpdate.Name = "btnCheckForUpdate"
        ' 
        ' barDockControlTop
        ' 
        barDockControlTop.CausesValidation = False
        barDockControlTop.Dock = DockStyle.Top
        barDockControlTop.Location = New Point(0, 0)
        barDockControlTop.Manager = BarManager1
        barDockControlTop.Size = New Size(684, 30)
        ' 
        ' barDockControlBottom
        ' 
        barDockControlBottom.CausesValidation = False
        barDockControlBottom.Dock = DockStyle.Bottom
        barDockControlBottom.Location = New Point(0, 777)
        barDockControlBottom.Manager = BarManager1
        barDockControlBottom.Size = New Size(684, 0)
        ' 
        ' barDockControlLeft
        ' 
        barDockControlLeft.CausesValidation = False
        barDockControlLeft.Dock = DockStyle.Left
        barDockControlLeft.Location = New Point(0, 30)
        barDockControlLeft.Manager = BarManager1
        barDockControlLeft.Size = New Size(0, 747)
        ' 
        ' barDockControlRight
        ' 
        barDockControlRight.CausesValidation = False
        barDockControlRight.Dock = DockStyle.Right
        barDockControlRight.Location = New Point(684, 30)
        barDockControlRight.Manager = BarManager1
        barDockControlRight.Size = New Size(0, 747)
        ' 
        ' barBtnPreferences
        ' 
        barBtnPreferences.Caption = "Preferences"
        barBtnPreferences.Id = 0
        barBtnPreferences.Name = "barBtnPreferences"
        ' 
        ' BarSubItem1
        ' 
        BarSubItem1.Caption = "Preferences"
        BarSubItem1.Id = 2
        BarSubItem1.Name = "BarSubItem1"
        ' 
        ' SkinBarSubItem1
        ' 
        SkinBarSubItem1.Caption = "Skin Colors"
        SkinBarSubItem1.Id = 3
        SkinBarSubItem1.Name = "SkinBarSubItem1"
        ' 
        ' BarSubItem2
        ' 
        BarSubItem2.Caption = "Skin Colours"
        BarSubItem2.Id = 4
        BarSubItem2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem1), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem2), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem3), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem4), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem5), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem6), New DevExpress.XtraBars.LinkPersistInfo(BarButtonItem7)})
        BarSubItem2.Name = "BarSubItem2"
        ' 
        ' BarButtonItem1
        ' 
        BarButtonItem1.Caption = "Office 2016 Black"
        BarButtonItem1.Id = 5
        BarButtonItem1.Name = "BarButtonItem1"
        ' 
        ' BarButtonItem2
        ' 
        BarButtonItem2.Caption = "Office 2016 Colorful"
        BarButtonItem2.Id = 6
        BarButtonItem2.Name = "BarButtonItem2"
        ' 
        ' BarButtonItem3
        ' 
        BarButtonItem3.Caption = "Office 2016 Dark"
        BarButtonItem3.Id = 7
        BarButtonItem3.Name = "BarButtonItem3"
        ' 
        ' BarButtonItem4
        ' 
        BarButtonItem4.Caption = "Windows Light"
        BarButtonItem4.Id = 8
        BarButtonItem4.Name = "BarButtonItem4"
        ' 
        ' BarButtonItem5
        ' 
        BarButtonItem5.Caption = "Windows Dark"
        BarButtonItem5.Id = 9
        BarButtonItem5.Name = "BarButtonItem5"
        ' 
        ' BarButtonItem6
        ' 
        BarButtonItem6.Caption = "Office 2019 Dark Style"
        BarButtonItem6.Id = 10
        BarButtonItem6.Name = "BarButtonItem6"
        ' 
        ' BarButtonItem7
        ' 
        BarButtonItem7.Caption = "Office 2019 Black"
        BarButtonItem7.Id = 11
        BarButtonItem7.Name = "BarButtonItem7"
        ' 
        ' BarButtonItem8
        ' 
        BarButtonItem8.Caption = "Sharp Plus"
        BarButtonItem8.Id = 12
        BarButtonItem8.Name = "BarButtonItem8"
        ' 
        ' BarButtonItem9
        ' 
        BarButtonItem9.Caption = "Blueprint"
        BarButtonItem9.Id = 13
        BarButtonItem9.Name = "BarButtonItem9"
        ' 
        ' BarButtonItem10
        ' 
        BarButtonItem10.Caption = "BarButtonItem10"
        BarButtonItem10.Id = 15
        BarButtonItem10.Name = "BarButtonItem10"
        ' 
        ' XtraFolderBrowserDialog1
        ' 
        XtraFolderBrowserDialog1.SelectedPath = "XtraFolderBrowserDialog1"
        ' 
        ' StackPanel1
        ' 
        StackPanel1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        StackPanel1.AutoSize = True
        StackPanel1.ContentImageAlignment = ContentAlignment.TopLeft
        StackPanel1.Controls.Add(GroupBoxVideo)
        StackPanel1.Controls.Add(GroupBoxAudioAndVideo)
        StackPanel1.Controls.Add(GroupBoxAudio)
        StackPanel1.Controls.Add(PanelControl1)
        StackPanel1.LayoutDirection = DevExpress.Utils.Layout.StackPanelLayoutDirection.TopDown
        StackPanel1.Location = New Point(0, 0)
        StackPanel1.Margin = New Padding(0)
        StackPanel1.Name = "StackPanel1"
        StackPanel1.Size = New Size(681, 740)
        StackPanel1.TabIndex = 73
        ' 
        ' PanelControl1
        ' 
        PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        PanelControl1.Controls.Add(lblVersionNumber)
        PanelControl1.Controls.Add(btnExit)
        PanelControl1.Controls.Add(btnHarvest)
        PanelControl1.Location = New Point(10, 694)
        PanelControl1.Margin = New Padding(0)
        PanelControl1.Name = "PanelControl1"
        PanelControl1.Size = New Size(660, 45)
        PanelControl1.TabIndex = 81
        ' 
        ' lblVersionNumber
        ' 
        lblVersionNumber.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lblVersionNumber.Appearance.Font = New Font("Consolas", 8.25F)
        lblVersionNumber.Appearance.Options.UseFont = True
        lblVersionNumber.Location = New Point(6, 14)
        lblVersionNumber.Name = "lblVersionNumber"
        lblVersionNumber.Size = New Size(84, 13)
        lblVersionNumber.TabIndex = 79
        lblVersionNumber.Text = "gVersionNumber"
        ' 
        ' btnExit
        ' 
        btnExit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnExit.DialogResult = DialogResult.No
        btnExit.Location = New Point(586, 14)
        btnExit.Name = "btnExit"
        btnExit.Size = New Size(74, 23)
        btnExit.TabIndex = 78
        btnExit.Text = "Exit"
        ' 
        ' btnHarvest
        ' 
        btnHarvest.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnHarvest.DialogResult = DialogResult.No
        btnHarvest.Location = New Point(506, 14)
        btnHarvest.Name = "btnHarvest"
        btnHarvest.Size = New Size(74, 23)
        btnHarvest.TabIndex = 80
        btnHarvest.Text = "Test"
        btnHarvest.Visible = False
        ' 
        ' XtraScrollableControl1
        ' 
        XtraScrollableControl1.AutoScrollMinSize = New Size(600, 700)
        XtraScrollableControl1.Controls.Add(StackPanel1)
        XtraScrollableControl1.Dock = DockStyle.Fill
        XtraScrollableControl1.Location = New Point(0, 30)
        XtraScrollableControl1.Margin = New Padding(0)
        XtraScrollableControl1.Name = "XtraScrollableControl1"
        XtraScrollableControl1.Size = New Size(684, 747)
        XtraScrollableControl1.TabIndex = 85
        ' 
        ' frmLauncher
        ' 
        Appearance.ForeColor = SystemColors.HighlightText
        Appearance.Options.UseForeColor = True
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        ClientSize = New Size(684, 777)
        Controls.Add(XtraScrollableControl1)
        Controls.Add(barDockControlLeft)
        Controls.Add(barDockControlRight)
        Controls.Add(barDockControlBottom)
        Controls.Add(barDockControlTop)
        HelpButton = True
        IconOptions.Icon = CType(resources.GetObject("frmLauncher.IconOptions.Icon"), Icon)
        MaximizeBox = False
        MaximumSize = New Size(686, 807)
        MinimumSize = New Size(682, 564)
        Name = "frmLauncher"
        Text = "Music Media Helper Tools Launcher"
        CType(GroupBoxAudio, ComponentModel.ISupportInitialize).EndInit()
        GroupBoxAudio.ResumeLayout(False)
        GroupBoxAudio.PerformLayout()
        CType(GroupBoxVideo, ComponentModel.ISupportInitialize).EndInit()
        GroupBoxVideo.ResumeLayout(False)
        GroupBoxVideo.PerformLayout()
        CType(GroupBoxAudioAndVideo, ComponentModel.ISupportInitialize).EndInit()
        GroupBoxAudioAndVideo.ResumeLayout(False)
        GroupBoxAudioAndVideo.PerformLayout()
        CType(BarManager1, ComponentModel.ISupportInitialize).EndInit()
        CType(StackPanel1, ComponentModel.ISupportInitialize).EndInit()
        StackPanel1.ResumeLayout(False)
        CType(PanelControl1, ComponentModel.ISupportInitialize).EndInit()
        PanelControl1.ResumeLayout(False)
        PanelControl1.PerformLayout()
        XtraScrollableControl1.ResumeLayout(False)
        XtraScrollableControl1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Private WithEvents alertControl1 As DevExpress.XtraBars.Alerter.AlertControl
    Private WithEvents btnMusicVidTools As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnFileCopier As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnResample As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnPlayList As DevExpress.XtraEditors.SimpleButton
    Private WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Private WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Private WithEvents Label3 As DevExpress.XtraEditors.LabelControl
    Private WithEvents GroupBoxAudio As DevExpress.XtraEditors.GroupControl
    Private WithEvents Label7 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnScrape As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnSplitAndRename As DevExpress.XtraEditors.SimpleButton
    Private WithEvents Label8 As DevExpress.XtraEditors.LabelControl
    Private WithEvents GroupBoxVideo As DevExpress.XtraEditors.GroupControl
    Private WithEvents GroupBoxAudioAndVideo As DevExpress.XtraEditors.GroupControl
    Private WithEvents btnCreateChapters As DevExpress.XtraEditors.SimpleButton
    Private WithEvents Label9 As DevExpress.XtraEditors.LabelControl
    Private WithEvents Label11 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnGetAudioFromMKV As DevExpress.XtraEditors.SimpleButton
    Private WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Private WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Private WithEvents Bar2 As DevExpress.XtraBars.Bar
    Private WithEvents barBtnPreferences As DevExpress.XtraBars.BarButtonItem
    Private WithEvents barBtnAbout As DevExpress.XtraBars.BarButtonItem
    Private WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Private WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Private WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Private WithEvents SkinBarSubItem1 As DevExpress.XtraBars.SkinBarSubItem
    Private WithEvents BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Private WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents btnRenameAudioFiles As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Private WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Private WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Private WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnMergeSplitAudio As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnCheckForUpdate As DevExpress.XtraBars.BarButtonItem
    Private WithEvents btnAudioBatchCreation As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnSplitAndRenameMKA As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnRemix As DevExpress.XtraEditors.SimpleButton
    Private WithEvents ctnPentoTags As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Private WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnVolumes As DevExpress.XtraEditors.SimpleButton
    Private WithEvents Label4 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnMergeMKVandAudio As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Private WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnChannelSplitMerge As DevExpress.XtraEditors.SimpleButton
    Private WithEvents BaBtnPreferences As DevExpress.XtraBars.BarButtonItem
    Private WithEvents BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Private WithEvents Label5 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnRename As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnChannelDelay As DevExpress.XtraEditors.SimpleButton
    Private WithEvents Label6 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnBatchSplitMKVs As DevExpress.XtraEditors.SimpleButton
    Private WithEvents bbtnHelp As DevExpress.XtraBars.BarButtonItem
    Private WithEvents StackPanel1 As DevExpress.Utils.Layout.StackPanel
    Private WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnAtmosHelper As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnMPHDecoder As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnHarvest As DevExpress.XtraEditors.SimpleButton
    Private WithEvents lblVersionNumber As DevExpress.XtraEditors.LabelControl
    Private WithEvents btnExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
End Class
