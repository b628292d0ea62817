Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Batch creation tools for a tree of concert folders: Kodi NFO files, CUE files from chapters,
''' M3U playlists, JRiver XML sidecars, and scraping every concert folder in turn. The chosen tools
''' run one after the other over the start folder; progress and warnings are listed below.
''' </summary>
Public Class frmBatchMusicVideoProcessing
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private WithEvents _NFOs As clsMusicVideoNFOs
    Private WithEvents _CUEs As clsCUEfiles
    Private WithEvents _M3Us As clsMusicVideoProcessing
    Private WithEvents _JRiverXML As clsJRiverXMLFiles
    Private _CancelProcessing As Boolean = False
    Private _IsRunning As Boolean = False
    Private ReadOnly mSupportedVideoTypes As String = ".mkv .mp4 .vob .m2ts .avi"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub frmBatchMusicVideoProcessing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        txtStartFolder.Text = ConfigManager.Read("MVBatchStartFolder", "")
        chkCreateNFOs.Checked = ConfigManager.ReadBoolean("MVBatchCreateNFOs", True)
        chkTagSupportedFiles.Checked = ConfigManager.ReadBoolean("MVBatchTagFiles", False)
        chkCreateCUEs.Checked = ConfigManager.ReadBoolean("MVBatchCreateCUEs", False)
        chkCUECheckOnly.Checked = ConfigManager.ReadBoolean("MVBatchCUECheckOnly", False)
        chkCUEOnlyChaptered.Checked = ConfigManager.ReadBoolean("MVBatchCUEOnlyChaptered", True)
        chkCreateM3Us.Checked = ConfigManager.ReadBoolean("MVBatchCreateM3Us", False)
        chkIncludeDuration.Checked = ConfigManager.ReadBoolean("MVBatchIncludeDuration", True)
        chkCreateJRiverXML.Checked = ConfigManager.ReadBoolean("MVBatchCreateJRiverXML", False)
        chkScrapeFolders.Checked = ConfigManager.ReadBoolean("MVBatchScrape", False)
        chkAutoScrape.Checked = ConfigManager.ReadBoolean("MVBatchAutoScrape", True)
        chkAutoScrapeOnlyNew.Checked = ConfigManager.ReadBoolean("MVBatchAutoScrapeOnlyNew", True)
        chkAutoSave.Checked = ConfigManager.ReadBoolean("MVBatchAutoSave", False)
        chkShowDialogIfDataMissing.Checked = ConfigManager.ReadBoolean("MVBatchShowDialogIfDataMissing", False)
    End Sub

    Private Sub frmBatchMusicVideoProcessing_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _IsRunning Then
            ' The tools run on this window's thread; closing waits for them to stop.
            _CancelProcessing = True
            SetCancel()
            e.Cancel = True
            Return
        End If
        SaveSettings()
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Sub SaveSettings()
        ConfigManager.Write("MVBatchStartFolder", txtStartFolder.Text.Trim)
        ConfigManager.Write("MVBatchCreateNFOs", chkCreateNFOs.Checked)
        ConfigManager.Write("MVBatchTagFiles", chkTagSupportedFiles.Checked)
        ConfigManager.Write("MVBatchCreateCUEs", chkCreateCUEs.Checked)
        ConfigManager.Write("MVBatchCUECheckOnly", chkCUECheckOnly.Checked)
        ConfigManager.Write("MVBatchCUEOnlyChaptered", chkCUEOnlyChaptered.Checked)
        ConfigManager.Write("MVBatchCreateM3Us", chkCreateM3Us.Checked)
        ConfigManager.Write("MVBatchIncludeDuration", chkIncludeDuration.Checked)
        ConfigManager.Write("MVBatchCreateJRiverXML", chkCreateJRiverXML.Checked)
        ConfigManager.Write("MVBatchScrape", chkScrapeFolders.Checked)
        ConfigManager.Write("MVBatchAutoScrape", chkAutoScrape.Checked)
        ConfigManager.Write("MVBatchAutoScrapeOnlyNew", chkAutoScrapeOnlyNew.Checked)
        ConfigManager.Write("MVBatchAutoSave", chkAutoSave.Checked)
        ConfigManager.Write("MVBatchShowDialogIfDataMissing", chkShowDialogIfDataMissing.Checked)
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        If Directory.Exists(txtStartFolder.Text.Trim) Then XtraFolderBrowserDialog1.SelectedPath = txtStartFolder.Text.Trim
        If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
            txtStartFolder.Text = XtraFolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Dim lStartFolder As String = txtStartFolder.Text.Trim
        If lStartFolder = "" OrElse Not Directory.Exists(lStartFolder) Then
            XtraMessageBox.Show("Choose an existing start folder first", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If Not (chkCreateNFOs.Checked OrElse chkCreateCUEs.Checked OrElse chkCreateM3Us.Checked OrElse chkCreateJRiverXML.Checked OrElse chkScrapeFolders.Checked) Then
            XtraMessageBox.Show("Choose at least one tool to run", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        SaveSettings()
        ConfigManager.Persist()

        ListBoxLog.Items.Clear()
        _CancelProcessing = False
        _IsRunning = True
        btnStart.Enabled = False
        btnCancel.Enabled = True
        Try
            If chkCreateNFOs.Checked AndAlso Not _CancelProcessing Then
                lblInfo.Text = "Creating NFO files..."
                _NFOs = New clsMusicVideoNFOs With {.TagSupportedFiles = chkTagSupportedFiles.Checked}
                _NFOs.StartProcessing(lStartFolder, chkShowDialogIfDataMissing.Checked)
            End If
            If chkCreateCUEs.Checked AndAlso Not _CancelProcessing Then
                lblInfo.Text = "Creating CUE files..."
                _CUEs = New clsCUEfiles With {.CUECheckingOnlyMode = chkCUECheckOnly.Checked,
                                              .CUEOnlyProcessMultipleChapteredMedia = chkCUEOnlyChaptered.Checked}
                _CUEs.StartProcessing(lStartFolder, chkShowDialogIfDataMissing.Checked)
            End If
            If chkCreateM3Us.Checked AndAlso Not _CancelProcessing Then
                lblInfo.Text = "Creating M3U playlists..."
                _M3Us = New clsMusicVideoProcessing With {
                    .IncludeVideoDuration = chkIncludeDuration.Checked,
                    .UseForwardSlashes = ConfigManager.ReadBoolean("PLPrefsUseForwardSlashes", False),
                    .AboluteOrRelative = ConfigManager.Read("PLPrefsAbsoluteOrRelative", "Absolute"),
                    .RemoveDrive = ConfigManager.ReadBoolean("PLPrefsRemoveDrive", False)}
                ' Every supported video type is listed, e.g. "*.mkv".
                _M3Us.IncludeMusicVideoFilesList = _M3Us.SupportedFileMediaTypesForProcessing.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).ToList
                _M3Us.StartProccessingMusicVideos(lStartFolder, "*.*")
            End If
            If chkCreateJRiverXML.Checked AndAlso Not _CancelProcessing Then
                lblInfo.Text = "Creating JRiver XML files..."
                _JRiverXML = New clsJRiverXMLFiles
                _JRiverXML.StartProcessing(lStartFolder, chkShowDialogIfDataMissing.Checked)
            End If
            If chkScrapeFolders.Checked AndAlso Not _CancelProcessing Then
                ScrapeFolders(New DirectoryInfo(lStartFolder))
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _IsRunning = False
            btnStart.Enabled = True
            btnCancel.Enabled = False
            lblInfo.Text = If(_CancelProcessing, "Cancelled", "Completed") & " - " & ListBoxLog.Items.Count & " messages"
        End Try
    End Sub

    ''' <summary>
    ''' Opens the scraper for each folder holding video files, one at a time, in its batch mode.
    ''' The scraper's "stop batch" ends the run.
    ''' </summary>
    Private Sub ScrapeFolders(pStartFolder As DirectoryInfo)
        Dim lFolders As New List(Of DirectoryInfo)
        CollectVideoFolders(pStartFolder, lFolders)
        Dim lCount As Integer = 0
        For Each lFolder In lFolders
            If _CancelProcessing Then Exit For
            lCount += 1
            lblInfo.Text = "Scraping " & lCount & " of " & lFolders.Count & ": " & lFolder.Name
            Application.DoEvents()
            Using lScraper As New frmMusicVideoScraper2
                lScraper.ScrapingInBatchMode = True
                lScraper.AutoScrapingMode = chkAutoScrape.Checked
                lScraper.AutoScrapeOnlyNew = chkAutoScrapeOnlyNew.Checked
                lScraper.AutoSaveMode = chkAutoSave.Checked
                lScraper.CurrentFolderToProcess = lFolder
                lScraper.ShowDialog(Me)
                AddLog("Scraped: " & lFolder.FullName)
                If lScraper.StopProcessingBatch Then
                    _CancelProcessing = True
                End If
            End Using
        Next
    End Sub

    Private Sub CollectVideoFolders(pDirectory As DirectoryInfo, pFolders As List(Of DirectoryInfo))
        Try
            If pDirectory.GetFiles().Any(Function(f) f.Extension <> "" AndAlso mSupportedVideoTypes.Contains(f.Extension.ToLower)) Then
                pFolders.Add(pDirectory)
            End If
            For Each lChild In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If (lChild.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 AndAlso lChild.Name <> "$RECYCLE.BIN" AndAlso lChild.Name <> "extrafanart" Then
                    CollectVideoFolders(lChild, pFolders)
                End If
            Next
        Catch ex As Exception
            AddLog("Error reading folder: " & pDirectory.FullName & " - " & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        _CancelProcessing = True
        SetCancel()
        lblInfo.Text = "Cancel pending..."
    End Sub

    Private Sub SetCancel()
        If _NFOs IsNot Nothing Then _NFOs.CancelProcessing = True
        If _CUEs IsNot Nothing Then _CUEs.CancelProcessing = True
        If _M3Us IsNot Nothing Then _M3Us.CancelProcessing = True
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub AddLog(pText As String)
        ListBoxLog.Items.Add(pText)
        ListBoxLog.SelectedIndex = ListBoxLog.Items.Count - 1
        Application.DoEvents()
    End Sub

#Region "Tool events"

    Private Sub _NFOs_FolderProcessed(sender As Object, e As EventArgs) Handles _NFOs.FolderProcessed
        AddLog("NFO: " & _NFOs.LastFolderProcessed)
    End Sub

    Private Sub _NFOs_NFOWarningMessage(pWarningMessage As String) Handles _NFOs.NFOWarningMessage
        AddLog("Warning: " & pWarningMessage)
    End Sub

    Private Sub _CUEs_FolderProcessed(sender As Object, e As EventArgs) Handles _CUEs.FolderProcessed
        AddLog("CUE: " & _CUEs.LastFolderProcessed)
    End Sub

    Private Sub _CUEs_CheckResults(pResults As String) Handles _CUEs.CheckResults
        AddLog("Check: " & pResults)
    End Sub

    Private Sub _CUEs_NFOWarningMessage(pWarningMessage As String) Handles _CUEs.NFOWarningMessage
        AddLog("Warning: " & pWarningMessage)
    End Sub

    Private Sub _M3Us_FolderProcessed(sender As Object, e As EventArgs) Handles _M3Us.FolderProcessed
        AddLog("M3U: " & _M3Us.LastFolderProcessed)
    End Sub

    Private Sub _JRiverXML_FolderProcessed(sender As Object, e As EventArgs) Handles _JRiverXML.FolderProcessed
        AddLog("JRiver XML: " & _JRiverXML.LastFolderProcessed)
    End Sub

    Private Sub _JRiverXML_NFOWarningMessage(pWarningMessage As String) Handles _JRiverXML.NFOWarningMessage
        AddLog("Warning: " & pWarningMessage)
    End Sub

#End Region
End Class
