Imports System.ComponentModel
Imports System.Reflection
Imports TaggingApp.IsolatedStorage

''' <summary>
''' What the launcher does itself: preferences, About, Help, update history, the update check and
''' download (against the local stand-in service), skins, the developer-only HEVC test button, and
''' channel players ended on close. Settings are kept in a folder of the test.
''' </summary>
Public Class LauncherMenuTests
    Implements IDisposable

    Private ReadOnly mFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "launcher-tests-" & Guid.NewGuid().ToString("N"))).FullName
    Private Const StoppedService As String = "http://127.0.0.1:1/"
    ''' <summary>The program's globals (settings folder, web addresses, options the screens set) as they were before the test.</summary>
    Private ReadOnly mGlobals As Dictionary(Of FieldInfo, Object) =
        {GetType(frmLauncher).Assembly.GetType("TaggingApp.modGlobals"), GetType(VelsaVo.modUtils)}.SelectMany(Function(t) t.GetFields(BindingFlags.Public Or BindingFlags.Static)).
            Where(Function(f) Not f.IsInitOnly AndAlso Not f.IsLiteral).ToDictionary(Function(f) f, Function(f) f.GetValue(Nothing))

    Public Sub New()
        gAppDataPath = Path.Combine(mFolder, "settings")
        gBetaVersionNumber = ""
        gBetaReleaseOptIn = False
        UseService(StoppedService)
        ' Closing a launcher ends every process of this name: one that no other program uses.
        gLastChannelPlayProcessName = "mmhplayer12"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each lGlobal In mGlobals
            lGlobal.Key.SetValue(Nothing, lGlobal.Value)
        Next
        MakeDictionaryOfPropercaseExemptions(gProperCaseWordExemptions)
        AudioMedia.StopStubService()
    End Sub

    <Fact>
    Public Sub PreferencesAreStoredAndReadBackWithTheProperCaseExemptions()
        gProperCaseWordExemptions = "a of"
        Using lPrefs = Shown(New frmAppPreferences)
            Assert.Equal("a of", CStr(lPrefs.meRestrictedWords.EditValue))
            lPrefs.chkUsePropercaseTags.Checked = True
            lPrefs.chkExlcudeRestrictedWords.Checked = True
            lPrefs.meRestrictedWords.EditValue = "a of the"
            lPrefs.chkUseSeparatorDash.Checked = True
            lPrefs.chkUseArtistNameInFileNames.Checked = True
            lPrefs.chkUseLeaving.Checked = True
            lPrefs.chkOptInToBetaReleases.Checked = True
            lPrefs.RadioGroup1.SelectedIndex = 1
            lPrefs.btnSave.PerformClick()
        End Using

        Dim lStore = ConfigurationManager.GetConfigurationManager("TaggingApp")
        Assert.Equal("a of the", lStore.Read("ProperCaseWordExemptions", ""))
        Assert.Equal("-", lStore.Read("FileNameTrackSeparator", ""))
        Assert.True(lStore.ReadBoolean("UseArtistInFileName", False))
        Assert.True(lStore.ReadBoolean("UseRestrictedWordProperCase", False))
        Assert.Equal("Leave", lStore.Read("CellUpdateFromTagEditorMode", ""))
        Assert.True(lStore.ReadBoolean("OptInToBetaReleseNotifications", False))
        Assert.False(lStore.ReadBoolean("FolderDialogStyleCompact", True))
        ' Tags in proper case keep the exemptions in lower case after the first word.
        Assert.Equal("The Sound of the Music", "the sound OF the music".ToProper)

        Using lPrefs = Shown(New frmAppPreferences)
            Assert.Equal("a of the", CStr(lPrefs.meRestrictedWords.EditValue))
            Assert.True(lPrefs.chkUseSeparatorDash.Checked)
            Assert.True(lPrefs.chkUseArtistNameInFileNames.Checked)
            Assert.True(lPrefs.chkUseLeaving.Checked)
            Assert.Equal(1, lPrefs.RadioGroup1.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsThisVersionOrTheBetaNumber()
        Using lAbout = Shown(New frmAbout)
            Assert.Equal(gVersionNumber, lAbout.lblVersionNumber.Text)
        End Using
        gBetaVersionNumber = "9.1.1 Beta 2"
        Using lAbout = Shown(New frmAbout)
            Assert.Equal("9.1.1 Beta 2", lAbout.lblVersionNumber.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheUsageNotes()
        Using lViewer = Shown(New frmPDFViewer(1))
            Assert.Equal(Path.Combine(AppContext.BaseDirectory, "Docs", "UsageNotes.pdf"), lViewer.PdfViewer1.DocumentFilePath)
            Assert.Equal(1, lViewer.PdfViewer1.PageCount)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateHistoryComesFromTheLocalChangeLogOrTheService()
        Assert.Equal(File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, "MMHChangeLog.txt")), HistoryLines(New UpdateAvailableDialog(False, "MMH Update History:", "", Nothing)))

        UseService(StartedService())
        gVersionNumber = "9.0.0"
        Dim lBeta = HistoryLines(New UpdateAvailableDialog(True, "", "", gURLtoBetaVersionFiles))
        Assert.StartsWith("Version 9.1.1 Beta 2", lBeta.First)
        Assert.Contains(lBeta, Function(l) l.StartsWith("Version 9.1.0"))
        ' The history ends before the heading of the running version.
        Assert.DoesNotContain(lBeta, Function(l) l.StartsWith("Version 9.0.0"))

        UseService(StoppedService)
        Assert.Empty(HistoryLines(New UpdateAvailableDialog(True, "", "", gURLtoVersionFiles)))
    End Sub

    <Fact>
    Public Async Function UpdateCheckComparesTheServedVersionsWithThisOne() As Task
        UseService(StartedService())
        Assert.Equal("Version: 9.0.0 (Update Available: 9.1.0)", Await CheckedLabel("9.0.0", False))
        Assert.Equal("Version: 9.1.0", Await CheckedLabel("9.1.0", False))
        ' Opted in to betas, "9.1.1 Beta 2" comes after 9.1.0 and before 9.1.1.
        Assert.Equal("Version: 9.1.0 (Update Available: 9.1.1 Beta 2)", Await CheckedLabel("9.1.0", True))
        Assert.Equal("Version: 9.1.1", Await CheckedLabel("9.1.1", True))
        ' The beta list out of reach, the served release still counts.
        gURLtoBetaVersionFiles = StoppedService & "mmh/MMHBetaVersions.txt"
        Assert.Equal("Version: 9.0.0 (Update Available: 9.1.0)", Await CheckedLabel("9.0.0", True))
    End Function

    <Fact>
    Public Async Function UpdateCheckWithTheServiceStoppedSaysItCouldNotCheck() As Task
        Assert.Equal("Version: 9.0.0 (could not check for updates)", Await CheckedLabel("9.0.0", False))
    End Function

    <Fact>
    Public Async Function UpdateIsDownloadedIntoDownloadsAndHandedToTheInstaller() As Task
        UseService(StartedService())
        Dim lDownloads = Directory.CreateDirectory(Path.Combine(mFolder, "Downloads")).FullName
        Dim lConfig = Directory.CreateDirectory(Path.Combine(mFolder, "config")).FullName
        File.WriteAllText(Path.Combine(lConfig, "user-dirs.dirs"), $"XDG_DOWNLOAD_DIR=""{lDownloads}""")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", lConfig)
        Try
            Dim lInstall As String = Nothing
            Dim lUpdater As New MMHUpdater
            AddHandler lUpdater.InstallUpdateNow, Sub(f) lInstall = f
            Dim lDownload = lUpdater.GetType().GetMethod("DownLoadFileInBackground", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim lFile = Await CType(lDownload.Invoke(lUpdater, {"MMHInstaller.msi", gURLtoInstaller}), Task(Of String))

            Assert.Equal(Path.Combine(lDownloads, "MMHInstaller.msi"), lFile)
            Assert.Equal(New Net.WebClient().DownloadData(gURLtoInstaller), File.ReadAllBytes(lFile))
            Dim lUntil = Date.Now.AddSeconds(10)
            While lInstall Is Nothing AndAlso Date.Now < lUntil
                Await Task.Delay(50)
            End While
            Assert.Equal(lFile, lInstall)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
        End Try
    End Function

    <Fact>
    Public Sub SkinMenuItemsChangeTheSkinButNotTheStoredOne()
        With ConfigurationManager.GetConfigurationManager("TaggingApp")
            .Write("LookAndFeelSkinStyle", "WXI Office White")
            .Persist()
        End With
        Using lLauncher = Shown(New frmLauncher)
            Dim lBar = CType(Member(lLauncher, "Bar2"), DevExpress.XtraBars.Bar)
            Dim lMenu = lBar.ItemLinks.Select(Function(l) l.Item).OfType(Of DevExpress.XtraBars.BarSubItem).Single(Function(s) s.Caption = "Skin Colours")
            Assert.Equal(7, lMenu.ItemLinks.Count)
            ' Windows Light and Windows Dark are the DevExpress skins of those names.
            lMenu.ItemLinks.Single(Function(l) l.Item.Caption = "Windows Light").Item.PerformClick()
            Assert.Equal("DevExpress Style", DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)
            lMenu.ItemLinks.Single(Function(l) l.Item.Caption = "Windows Dark").Item.PerformClick()
            Assert.Equal("DevExpress Dark Style", DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)
            lLauncher.Close()
        End Using
        ' The stored skin, which Preferences show, stays a name of their list.
        Assert.Equal("WXI Office White", ConfigurationManager.GetConfigurationManager("TaggingApp").Read("LookAndFeelSkinStyle", ""))
    End Sub

    <Fact>
    Public Sub HevcTestButtonIsShownOnlyForTheDeveloperFile()
        Dim lCurrent = Environment.CurrentDirectory
        Environment.CurrentDirectory = mFolder
        Try
            Using lLauncher = Shown(New frmLauncher)
                Assert.False(CType(Member(lLauncher, "btnHarvest"), Control).Visible)
            End Using
            ' On Linux the developer's Windows path is a file name in the working folder.
            File.WriteAllText(Path.Combine(mFolder, "C:\Users\Talterio\Talterio\MMH.txt"), "")
            Using lLauncher = Shown(New frmLauncher)
                Assert.True(CType(Member(lLauncher, "btnHarvest"), Control).Visible)
            End Using
        Finally
            Environment.CurrentDirectory = lCurrent
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheLauncherEndsLeftoverChannelPlayers()
        Dim lPlayer = Path.Combine(mFolder, gLastChannelPlayProcessName)
        File.Copy("/bin/sleep", lPlayer)
        Process.Start("chmod", $"+x ""{lPlayer}""").WaitForExit()
        Using lProcess = Process.Start(New ProcessStartInfo(lPlayer, "60") With {.UseShellExecute = False})
            Using lLauncher = Shown(New frmLauncher)
                lLauncher.Close()
            End Using
            Assert.True(lProcess.WaitForExit(5000))
        End Using
    End Sub

    Private Shared Sub UseService(pBase As String)
        gURLtoVersionFiles = pBase & "mmh/MMHVersions.txt"
        gURLtoBetaVersionFiles = pBase & "mmh/MMHBetaVersions.txt"
        gURLtoInstaller = pBase & "mmh/MMHInstaller.msi"
        gURLtoBetaInstaller = pBase & "mmh/MMHBetaInstaller.msi"
    End Sub

    Private Shared Function StartedService() As String
        AudioMedia.StartStubService()
        Return Environment.GetEnvironmentVariable("MMH_STUB_SERVICE_URL")
    End Function

    Private Shared Async Function CheckedLabel(pVersion As String, pBetaOptIn As Boolean) As Task(Of String)
        gVersionNumber = pVersion
        gBetaReleaseOptIn = pBetaOptIn
        Dim lLabel As String = ""
        Dim lUpdater As New MMHUpdater
        AddHandler lUpdater.UpdateLabel, Sub(t) lLabel = t
        Assert.True(Await lUpdater.CheckIfUpdateAvailable(False))
        Return lLabel
    End Function

    Private Shared Function HistoryLines(pDialog As UpdateAvailableDialog) As List(Of String)
        Using pDialog
            Dim lList = AllControls(pDialog).OfType(Of DevExpress.XtraEditors.ListBoxControl).Single
            If lList.Items.Count > 0 Then lList.SelectedIndex = 0 ' a click on a line
            Return lList.Items.Cast(Of Object).Select(Function(i) i.ToString).ToList
        End Using
    End Function

    Private Shared Iterator Function AllControls(pParent As Control) As IEnumerable(Of Control)
        For Each lChild As Control In pParent.Controls
            Yield lChild
            For Each lInner In AllControls(lChild)
                Yield lInner
            Next
        Next
    End Function

    Private Shared Function Shown(Of T As Form)(pForm As T) As T
        pForm.Show()
        Application.DoEvents()
        Return pForm
    End Function

    ''' <summary>A control the designer declared Private.</summary>
    Private Shared Function Member(pForm As Object, pName As String) As Object
        Return pForm.GetType().GetProperty(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pForm)
    End Function
End Class
