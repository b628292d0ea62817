Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports System.IO
Imports TaggingApp.IsolatedStorage

''' <summary>
''' Main window of the program: Main sets global DevExpress options and runs it, the constructor
''' applies the saved skin, Load copies the remaining stored preferences into globals, the buttons
''' open tool forms, and the updater's events drive the version label and the installer launch.
''' </summary>
Public Class frmLauncher

    Public Event AddNewSongToPlayList(ByVal pfilePath As String)
    ''' <summary>
    ''' Comes from GetConfigurationManager in the constructor and may be replaced in Load after a
    ''' config upgrade. It is the store that Closing, Exit and the scrape folder memory write back
    ''' to.
    ''' </summary>
    Private ConfigManager As ConfigurationManager
    ''' <summary>
    ''' Loaded in Load from "MVLastScrapedParentFolder" and used to preselect the scrape folder
    ''' dialog. After a successful pick it is replaced by the parent of the chosen folder.
    ''' </summary>
    Private mLastScrapedParentFolder As String = ""
    ''' <summary>
    ''' Created last in the constructor. WithEvents lets its UpdateLabel and InstallUpdateNow events
    ''' reach the handlers below.
    ''' </summary>
    Private WithEvents _MMHUpdater As MMHUpdater
    ''' <summary>
    ''' WithEvents lets the file manager's AddNewSongToPlayList event be forwarded to the playlist.
    ''' Each click of btnFileCopier replaces this field, so only the latest file manager stays
    ''' wired.
    ''' </summary>
    Private WithEvents _frmManager As frmFileManager
    ''' <summary>
    ''' Set to True only when the user answers Yes in AskAndRunInstaller. The InstallUpdateNow
    ''' handler reads it after Invoke returns to decide whether to exit.
    ''' </summary>
    Private _ApplicationRestarting As Boolean = False
    ''' <summary>
    ''' Re-entry guard, so that clicking the button again while a manual update check is awaited
    ''' does nothing.
    ''' </summary>
    Private _ManualCheckForUpdate As Boolean = False
    Private _LatestVersionNoFromWeb As String = String.Empty
    ''' <summary>
    ''' Passed as the change log address to the update history dialog opened by clicking the version
    ''' label.
    ''' </summary>
    Private _URLforChangeLog As String

    ''' <summary>
    ''' Windows Forms and its common dialogs, such as the folder browser, need a single-threaded
    ''' apartment on the UI thread.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' Visual styles, text rendering and the DevExpress WindowsFormsSettings below must all be
        ' set before the first form is created, so that every form uses them.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        WindowsFormsSettings.ForceDirectXPaint()
        WindowsFormsSettings.SetPerMonitorDpiAware()
        WindowsFormsSettings.CompactUIMode = DevExpress.Utils.DefaultBoolean.True
        WindowsFormsSettings.EnableFormSkins()
        WindowsFormsSettings.DefaultFont = New Font("Tahoma", 8)
        WindowsFormsSettings.AllowAutoScale = DevExpress.Utils.DefaultBoolean.True
        WindowsFormsSettings.AllowDpiScale = True
        WindowsFormsSettings.AllowRoundedWindowCorners = DevExpress.Utils.DefaultBoolean.True
        WindowsFormsSettings.TrackWindowsAccentColor = DevExpress.Utils.DefaultBoolean.True
        ' Starts the message loop. The application ends when this launcher form closes.
        Application.Run(New frmLauncher())
    End Sub

    ''' <summary>
    ''' Order matters here: ensure the app data folder exists, then load the config and skin, then
    ''' create the updater whose check starts in Shown.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblVersionNumber.Text = "Version: " & gVersionNumber
        ' A failure to create the folder is ignored and construction carries on.
        Try
            If (Not Directory.Exists(gAppDataPath)) Then
                Directory.CreateDirectory(gAppDataPath)
            End If
        Catch ex As Exception
        Finally
        End Try
        Try
            ' When ConfigUpgraded is False, the default skin is written and persisted at once,
            ' while the upgrade itself runs later in Load. Otherwise the stored skin is read, with
            ' "WXI Darkness" as the fallback.
            ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
            If (Not ConfigManager.ConfigUpgraded) Then
                gCurrentLookAndFeel = "WXI Darkness"
                ConfigManager.Write("LookAndFeelSkinStyle", gCurrentLookAndFeel)
                ConfigManager.Persist()
            Else
                gCurrentLookAndFeel = ConfigManager.Read("LookAndFeelSkinStyle", "WXI Darkness")
                If gCurrentLookAndFeel = String.Empty Then gCurrentLookAndFeel = "WXI Darkness"
            End If
            ' Stored True, or no stored value, gives style 0 (compact) and False gives 1. The
            ' value is later assigned to the folder dialog's DialogStyle in scrape and harvest.
            gFolderDialogStyle = If(ConfigManager.ReadBoolean("FolderDialogStyleCompact", True), 0, 1)
            SkinManager.EnableFormSkins()
            ' Applied before the form is shown, so the window appears already skinned.
            SetLookAndFeelSkinStyle(gCurrentLookAndFeel)
        Catch ex As Exception
            ' On any config failure the default skin is still applied, so the form never keeps an
            ' unset skin.
            gCurrentLookAndFeel = "WXI Darkness"
            SetLookAndFeelSkinStyle(gCurrentLookAndFeel)
        Finally
        End Try
        _MMHUpdater = New MMHUpdater
    End Sub

    ''' <summary>
    ''' AfterInitialization makes DevExpress show the form only once its initialization has
    ''' finished.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmLauncher_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' For a config that is not yet upgraded, the current manager is dropped, the isolated
            ' storage config is upgraded, and a fresh manager is obtained so the reads below see
            ' the upgraded data.
            If (Not ConfigManager.ConfigUpgraded) Then
                ConfigManager = Nothing
                Dim UpgradeConfig As New clsMMH9ConfigUpdate
                UpgradeConfig.UpgradeIsolatedStorageConfig()
                ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
            End If
            ' Restores the form settings that Closing and Exit save with WriteFormSettings.
            ConfigManager.ReadFormSettings(Me, True)
            mLastScrapedParentFolder = ConfigManager.Read("MVLastScrapedParentFolder")
            gSaveChannelLevelsToDRFile = ConfigManager.ReadBoolean("SaveLevelsToDRFile", False)
            gUse16BitForDDPlus = ConfigManager.ReadBoolean("Use16BitDDPlus", False)
            gBetaReleaseOptIn = ConfigManager.ReadBoolean("OptInToBetaReleseNotifications", False)
            gUsePropercaseTags = ConfigManager.ReadBoolean("UsePropercaseTags", False)
            gUseRestrictedWordProperCase = ConfigManager.ReadBoolean("UseRestrictedWordProperCase", False)
            ' The default exemption list is a single space-separated string.
            ' MakeDictionaryOfPropercaseExemptions builds the lookup from it.
            gProperCaseWordExemptions = ConfigManager.Read("ProperCaseWordExemptions", "a and as at but by for from if in into like near nor of off on onto or so than that to when with")
            MakeDictionaryOfPropercaseExemptions(gProperCaseWordExemptions)
            ' The stored value is trimmed and then mapped: "space" becomes " ", "-" becomes " - ",
            ' and anything else, including "." or an empty value, becomes ". ".
            gFilenameTrackSeparator = ConfigManager.Read("FileNameTrackSeparator", ".").Trim
            Select Case gFilenameTrackSeparator
                Case "space"
                    gFilenameTrackSeparator = " "
                Case "-"
                    gFilenameTrackSeparator = " - "
                Case Else
                    gFilenameTrackSeparator = ". "
            End Select
        Catch ex As Exception
        End Try

        ' A beta build forces beta notifications on and persists that choice, overriding the
        ' stored preference. The label then shows the beta number instead of gVersionNumber.
        If gBetaVersionNumber <> String.Empty Then
            lblVersionNumber.Text = "Version: " & gBetaVersionNumber
            gBetaReleaseOptIn = True
            ConfigManager.Write("OptInToBetaReleseNotifications", True)
            ConfigManager.Persist()
        Else
            lblVersionNumber.Text = "Version: " & gVersionNumber
        End If
        btnCheckForUpdate.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ' The harvest button is shown only when that specific local file exists.
        btnHarvest.Visible = File.Exists("C:\Users\Talterio\Talterio\MMH.txt")

    End Sub

    ''' <summary>
    ''' Names with the "WXI " prefix map to the WXI skin with a palette, for example "WXI Office
    ''' Black" gives WXICompact.OfficeBlack. Only "Darkness (wide)" uses the non-compact palette. A
    ''' WXI suffix that matches no case leaves the skin unchanged. The two DevExpress style names
    ''' are passed straight through, and any other name falls back to compact Darkness. This method
    ''' does not assign gCurrentLookAndFeel, which is the value Closing persists.
    ''' </summary>
    Private Sub SetLookAndFeelSkinStyle(ByVal pSkinStyleName As String)
        Try
            Dim SkinSubName As String = ""
            If pSkinStyleName.StartsWith("WXI ") Then
                SkinSubName = pSkinStyleName.Replace("WXI ", "")
                Select Case SkinSubName
                    Case "Darkness"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.Darkness)
                    Case "Darkness (wide)"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXI.Darkness)
                    Case "Office Black"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.OfficeBlack)
                    Case "Office Dark Grey"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.OfficeDarkGray)
                    Case "Office White"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.OfficeWhite)
                    Case "Office Colorful"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.OfficeColorful)
                    Case "Clearness"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.Clearness)
                    Case "Sharpness"
                        UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.Sharpness)
                End Select
            ElseIf pSkinStyleName = "DevExpress Style" OrElse pSkinStyleName = "DevExpress Dark Style" Then
                UserLookAndFeel.Default.SetSkinStyle(pSkinStyleName)
            Else
                UserLookAndFeel.Default.SetSkinStyle(
            "WXI",
            SkinSvgPalette.WXICompact.Darkness)
            End If
            ' Lets pending messages run so that the new skin is active before its colors are read
            ' below.
            Application.DoEvents()
            ' Copies named colors of the active skin into global color variables.
            Dim skin As Skin = CommonSkins.GetSkin(DefaultLookAndFeel1.LookAndFeel)

            gSkinColorText = skin.Colors.Item("ControlText")
            gSkinColorTextDisabled = skin.Colors.Item("DisabledControl")

            gSkinColorHighlight = skin.Colors.Item("HighLightText")
            gSkinColorBack = skin.Colors.Item("Control")
            gSkinColorBackHighlight = skin.Colors.Item("Highlight")
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Saves form settings and the current skin name, then persists them. Exit also writes form
    ''' settings before calling Close, which leads here.
    ''' </summary>
    Private Sub frmLauncher_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try

            ConfigManager.WriteFormSettings(Me)
            ConfigManager.Write("LookAndFeelSkinStyle", gCurrentLookAndFeel)
            ConfigManager.Persist()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Opens the default instance of the preferences form modally.
    ''' </summary>
    Private Sub BaBtnPreferences_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BaBtnPreferences.ItemClick
        frmAppPreferences.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The updater may raise this from a background thread. InvokeRequired routes the label changes
    ''' through Invoke onto the UI thread. Any text containing "Update Available" turns the label
    ''' red, and nothing in this method turns it back.
    ''' </summary>
    Private Sub frmLauncher_UpdateLabel(pText As String) Handles _MMHUpdater.UpdateLabel
        Try
            If lblVersionNumber.InvokeRequired Then
                lblVersionNumber.Invoke(Sub() lblVersionNumber.Text = pText)
                If pText.Contains("Update Available") Then
                    ' Update available - Highlight label
                    lblVersionNumber.Invoke(Sub() lblVersionNumber.ForeColor = Color.Red)
                End If
            Else
                lblVersionNumber.Text = pText
                If pText.Contains("Update Available") Then
                    ' Update available - Highlight label
                    lblVersionNumber.ForeColor = Color.Red
                End If
            End If

            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSplitAndRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSplitAndRename.Click
        ' NoSpltMKVOption False keeps the MKV split option. btnRenameAudioFiles opens the same
        ' form with it set to True.
        Dim frmRename As New frmRenameMusicVideos With {.NoSpltMKVOption = False}
        frmRename.Show()
    End Sub

    Private Sub btnBatchSplitMKVs_Click(sender As System.Object, e As System.EventArgs) Handles btnBatchSplitMKVs.Click
        ' Modal. The form is disposed as soon as it closes.
        Dim frmBatchSplitMKVs As New frmBatchSplitAndJoinVideo
        frmBatchSplitMKVs.ShowDialog()
        frmBatchSplitMKVs.Dispose()
    End Sub

    Private Sub btnScrape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScrape.Click
        ' The previous folder is preselected only if it is non-empty and still exists.
        If mLastScrapedParentFolder <> String.Empty AndAlso Directory.Exists(mLastScrapedParentFolder) Then
            XtraFolderBrowserDialog1.SelectedPath = mLastScrapedParentFolder
        End If

        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim diParentFolder As DirectoryInfo = New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)

                ' The scraper opens only when the chosen folder directly holds at least one
                ' supported video. Otherwise a warning is shown.
                If DoesFolderContainVideoFiles(diParentFolder) Then
                    ' Stores the parent so the next dialog opens one level up. For example,
                    ' choosing D:\Videos\ArtistA stores D:\Videos. A drive root has no parent, so
                    ' the root itself is stored.
                    mLastScrapedParentFolder = If(diParentFolder.Parent IsNot Nothing, diParentFolder.Parent.FullName, diParentFolder.FullName)
                    Try
                        ConfigManager.Write("MVLastScrapedParentFolder", mLastScrapedParentFolder)
                        ConfigManager.Persist()
                    Catch ex As Exception
                    Finally
                    End Try
                    ' Opened modeless with the chosen folder, so several scrapers can run at once.
                    Dim frmScrape As frmMusicVideoScraper2 = New frmMusicVideoScraper2 With {.CurrentFolderToProcess = diParentFolder}
                    frmScrape.Show()
                Else
                    XtraMessageBox.Show("The folder selected does not contain supported any video files", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If
        Catch ex As Exception
            ' Errors from the dialog or the folder checks are shown to the user.
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks only the folder's top-level files, because GetFiles with a pattern and no option does
    ''' not recurse. The extension is lower-cased, so "Clip.MP4" gives ".mp4", a match. A file
    ''' without an extension gives "", which is never in the list. Errors while listing the files
    ''' return False.
    ''' </summary>
    Private Function DoesFolderContainVideoFiles(ByVal pDirectory As DirectoryInfo) As Boolean
        Dim lstSupportedExtensionsStr As String = ".mkv .mp4 .vob .m2ts .avi"
        Try
            For Each lFile As FileInfo In pDirectory.GetFiles("*.*")
                If Array.IndexOf(lstSupportedExtensionsStr.Split(" "c), lFile.Extension.ToLower) >= 0 Then
                    Return True
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    Private Sub btnPlayList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlayList.Click
        ' Each click creates a new playlist and replaces the field, so songs forwarded from the
        ' file manager go to the newest one.
        _frmPlayList = New frmPlayList2
        _frmPlayList.Show()
    End Sub

    Private Sub btnRemix_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemix.Click
        Dim lConvert As New frmRemixAudio
        lConvert.ShowDialog(Me)

    End Sub

    Private Sub btnResample_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResample.Click
        Dim lReSample As New frmReSample
        lReSample.ShowDialog(Me)
    End Sub

    Private Sub btnVolumes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVolumes.Click

        Dim lChannelVolume As New frmChannelVolume

        ' Called before Show so that the form opens allowing both folders and files.
        lChannelVolume.AllowSelectFoldersAndFiles(True)
        lChannelVolume.Show(Me)

    End Sub

    Private Sub btnFileCopier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileCopier.Click
        ' Assigning through the WithEvents field unhooks the previous manager's event and hooks
        ' this one.
        _frmManager = New frmFileManager
        _frmManager.Show()
    End Sub

    Private Sub btnRenameAudioFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRenameAudioFiles.Click
        Dim frmRename As New frmRenameMusicVideos With {.NoSpltMKVOption = True}
        frmRename.Show()
    End Sub

    Private Sub btnMusicVidTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMusicVidTools.Click
        Dim frmMusicVideoTools As New frmBatchMusicVideoProcessing
        frmMusicVideoTools.Show(Me)

    End Sub

    Private Sub btnCreateChapters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateChapters.Click
        Dim frmChapterEditor As New frmMediaFileChapterEditor
        frmChapterEditor.Show(Me)

    End Sub

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim frmRename As New frmMusicFolderRename
        frmRename.ShowDialog(Me)
    End Sub

    Private Sub btnGetAudioFromMKV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetAudioFromMKV.Click
        Dim lConvert As New frmConvertMKVtoFLAC
        lConvert.ShowDialog(Me)
    End Sub

    Private Sub btnMergeSplitAudio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMergeSplitAudio.Click
        Dim frmMergeSplitAudio As New frmMergeSplitAudio
        frmMergeSplitAudio.Show(Me)
    End Sub

    Private Sub btnAudioBatchCreation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAudioBatchCreation.Click
        Dim lFrmBatchAudio As New frmMusicAudioBatchLauncher
        lFrmBatchAudio.Show(Me)

    End Sub

    ''' <summary>
    ''' Stays Nothing until btnPlayList is clicked. Until then, songs forwarded from the file
    ''' manager are not added anywhere.
    ''' </summary>
    Private _frmPlayList As frmPlayList2

    Private Sub BarButtonItem2_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles barBtnAbout.ItemClick
        Dim lfrmAbout As New frmAbout
        lfrmAbout.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' One handler serves all seven theme items and chooses by caption. "Windows Light" and
    ''' "Windows Dark" map to the DevExpress style names. Any other caption is passed as-is, so it
    ''' must match a name handled in SetLookAndFeelSkinStyle, such as "WXI Office White".
    ''' </summary>
    Private Sub BarButtonItem1_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick, BarButtonItem6.ItemClick, BarButtonItem5.ItemClick, BarButtonItem4.ItemClick, BarButtonItem3.ItemClick, BarButtonItem2.ItemClick, BarButtonItem1.ItemClick
        Select Case e.Item.Caption
            Case "Windows Light"
                SetLookAndFeelSkinStyle("DevExpress Style")
            Case "Windows Dark"
                SetLookAndFeelSkinStyle("DevExpress Dark Style")
            Case Else
                SetLookAndFeelSkinStyle(e.Item.Caption)
        End Select

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Close then raises Closing, which writes the form settings again and persists them.
        ConfigManager.WriteFormSettings(Me)
        Me.Close()
    End Sub

    Private Sub _frmManager_AddNewSongToPlayList(pfilePath As String) Handles _frmManager.AddNewSongToPlayList
        Try

            ' Forwards the path only when a playlist has been opened.
            If Not _frmPlayList Is Nothing Then
                _frmPlayList.AddNewSongToPlayList(pfilePath)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ctnPentoTags_Click(sender As System.Object, e As System.EventArgs) Handles ctnPentoTags.Click
        Dim lfrmCopyPenteoTags As New frmCopyPenteoTags(False)
        lfrmCopyPenteoTags.Show(Me)
    End Sub

    Private Sub btnMergeMKVandAudio_Click(sender As System.Object, e As System.EventArgs) Handles btnMergeMKVandAudio.Click
        Dim lfrmMergeMKVFLAC As New frmMergeMKVandAudio(False)

        lfrmMergeMKVFLAC.Show()
    End Sub

    Private Sub btnChannelSplitMerge_Click(sender As System.Object, e As System.EventArgs) Handles btnChannelSplitMerge.Click
        Dim lFrm As New frmChannelSplitMerge
        lFrm.Show()

    End Sub

    Private Sub lblVersionNumber_Click(sender As System.Object, e As System.EventArgs) Handles lblVersionNumber.Click
        ' Shows the update history dialog, passing _URLforChangeLog as its change log address.
        XtraDialog.Show(New UpdateAvailableDialog(False, "MMH Update History:", String.Empty, _URLforChangeLog), "Music Media Helper Update Log", MessageBoxButtons.OK)
    End Sub

    Private Sub frmLauncher_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' The title-bar help button and the help bar item both open the same PDF viewer with
        ' argument 1.
        Dim lPDFView As New frmPDFViewer(1) 'Usage Notes
        lPDFView.Show()
    End Sub

    Private Sub btnChannelDelay_Click(sender As System.Object, e As System.EventArgs) Handles btnChannelDelay.Click
        Dim lfrmDelay As New frmChannelDelay
        lfrmDelay.Show()
    End Sub

    Private Sub BarButtonItem11_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnHelp.ItemClick
        Dim lPDFView As New frmPDFViewer(1) 'Usage Notes
        lPDFView.Show()
    End Sub

    ''' <summary>
    ''' When the window handle is destroyed, every running process named gLastChannelPlayProcessName
    ''' is killed and waited for. A failure on one process is ignored and the loop moves on to the
    ''' next.
    ''' </summary>
    Private Sub frmLauncher_HandleDestroyed(sender As Object, e As System.EventArgs) Handles MyBase.HandleDestroyed
        Try
            Dim PrevProcesses() As Process = Process.GetProcessesByName(gLastChannelPlayProcessName)
            Dim lproc As Process
            For Each lproc In PrevProcesses
                Try
                    lproc.Kill()
                    lproc.WaitForExit()
                Catch
                End Try
            Next
        Catch
        End Try

    End Sub

    Private Sub btnAtmosHelper_Click(sender As System.Object, e As System.EventArgs) Handles btnAtmosHelper.Click
        ' Starts the executable from the application folder. Using disposes only the Process
        ' object; the started program keeps running.
        Using atmosHelperProcess As New Process
            atmosHelperProcess.StartInfo.CreateNoWindow = False
            atmosHelperProcess.StartInfo.UseShellExecute = False
            atmosHelperProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "PriraVan.exe")
            atmosHelperProcess.StartInfo.Arguments = ""
            atmosHelperProcess.Start()
        End Using

    End Sub

    Private Sub btnMPHDecoder_Click(sender As System.Object, e As System.EventArgs) Handles btnMPHDecoder.Click
        Dim lfrm As New frmMPEGHDecoder
        lfrm.Show()
    End Sub

    ''' <summary>
    ''' Invoke runs AskAndRunInstaller synchronously on the UI thread, so the flag is final when it
    ''' returns. The application exits only if the user agreed.
    ''' </summary>
    Private Sub _MMHUpdater_InstallUpdateNow(pFileToInstall As String) Handles _MMHUpdater.InstallUpdateNow
        Me.Invoke(Sub() AskAndRunInstaller(pFileToInstall))
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        If _ApplicationRestarting = True Then
            Application.Exit()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' On No, the label shows where the installer is and the method returns. On Yes, it continues:
    ''' it returns quietly if the file is missing, shell-executes the file if its path contains
    ''' ".msi", and otherwise starts MMHUpdate.exe from the application folder with the file path as
    ''' its argument.
    ''' </summary>
    Private Sub AskAndRunInstaller(pFileToInstall As String)
        Dim response As DialogResult = XtraMessageBox.Show($"The update Installer is downloaded to your Downloads folder" & vbCrLf &
                                                    $"(Installer File: {pFileToInstall})" & vbCrLf & vbCrLf &
                                                    "Do you want to Exit MMH and auto run the Installer now?",
                                                    "Install Update Now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Try
            If response = DialogResult.Yes Then
                _ApplicationRestarting = True
                frmLauncher_UpdateLabel($"Exiting the application to install update")
            Else
                frmLauncher_UpdateLabel($"Exit MMH and install from folder: {pFileToInstall}")
                Application.DoEvents()
                Exit Sub
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in DownloadFileCompleted " & vbCrLf &
                                ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try

            If Not File.Exists(pFileToInstall) Then
                Exit Sub
            End If
            ' Contains checks for ".msi" anywhere in the path, not only at the end.
            If pFileToInstall.Contains(".msi") Then
                Dim p As New ProcessStartInfo()
                p.FileName = pFileToInstall
                ' UseShellExecute lets Windows open the .msi file with its associated installer.
                p.UseShellExecute = True
                Process.Start(p)
            Else
                ' Find the path of the current Launcher/App executable
                ' Build the arguments to pass to the clsResourceUpdate
                Try
                    ' MMHUpdate.exe is expected to sit in the same folder as this executable.
                    Dim UpdateAppPath As String = Path.Combine(AppContext.BaseDirectory, "MMHUpdate.exe")
                    Dim clsResourceUpdateArg As String = pFileToInstall

                    Dim p As ProcessStartInfo = New ProcessStartInfo(UpdateAppPath, clsResourceUpdateArg) With {
                    .CreateNoWindow = False,
                    .UseShellExecute = True,
                    .WindowStyle = ProcessWindowStyle.Normal,
                    .WorkingDirectory = AppContext.BaseDirectory}
                    Using MMHUpdateProcess As New Process()
                        MMHUpdateProcess.StartInfo = p
                        MMHUpdateProcess.Start()
                    End Using
                Catch ex As Exception
                End Try


            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub XtraScrollableControl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles XtraScrollableControl1.Click

    End Sub

    ''' <summary>
    ''' Waits one second after the form first appears, then runs the automatic check with False. Any
    ''' exception from the check is ignored.
    ''' </summary>
    Private Async Sub frmLauncher_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Await Task.Delay(1000)    ' Just a little time to let things settle before we check for updates
            Await _MMHUpdater.CheckIfUpdateAvailable(False)


        Catch ex As Exception
        Finally

        End Try
    End Sub

    Private Async Sub btnCheckForUpdate_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnCheckForUpdate.ItemClick
        ' The flag is set before the await and cleared after it, so a second click during a
        ' running check returns at once.
        If _ManualCheckForUpdate Then Exit Sub
        _ManualCheckForUpdate = True
        Await _MMHUpdater.CheckIfUpdateAvailable(True)
        _ManualCheckForUpdate = False
    End Sub

    Private Async Sub btnHarvest_Click(sender As Object, e As EventArgs) Handles btnHarvest.Click
        ' Reuses the shared folder dialog with the stored dialog style.
        XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
        Dim result As DialogResult = XtraFolderBrowserDialog1.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Then
            Dim clsConverter As New clsConvertToHEVC
            ' Awaited, so "DONE" appears only after ProcessFolders has finished with the chosen
            ' folder.
            Await clsConverter.ProcessFolders(XtraFolderBrowserDialog1.SelectedPath)
            XtraMessageBox.Show("DONE", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

End Class
