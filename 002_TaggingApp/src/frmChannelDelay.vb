Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Hosts the channel delay control: the file to shift is opened here (button or drop) and the
''' control applies the delays with sox.
''' </summary>
Public Class frmChannelDelay
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private _LastFolderSelected As String = ""
    Private Const mSupportedFileTypes As String = ".flac .wav .dsf"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub frmChannelDelay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        _LastFolderSelected = ConfigManager.Read("ChannelDelayFolder", "")
    End Sub

    Private Sub frmChannelDelay_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        Using lDialog As New OpenFileDialog
            lDialog.Filter = "Audio Files (*.flac;*.wav;*.dsf)|*.flac;*.wav;*.dsf"
            If _LastFolderSelected <> "" AndAlso Directory.Exists(_LastFolderSelected) Then lDialog.InitialDirectory = _LastFolderSelected
            If lDialog.ShowDialog(Me) = DialogResult.OK Then LoadFile(lDialog.FileName)
        End Using
    End Sub

    Private Sub frmChannelDelay_DragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub frmChannelDelay_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim lFiles As String() = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only the first dropped file is used: the control shifts one file at a time.
        If lFiles IsNot Nothing AndAlso lFiles.Length > 0 Then LoadFile(lFiles(0))
    End Sub

    Private Sub LoadFile(pFileName As String)
        If Not mSupportedFileTypes.Contains(Path.GetExtension(pFileName).ToLower) OrElse Path.GetExtension(pFileName) = "" Then
            XtraMessageBox.Show("Only FLAC, WAV and DSF files can be delayed: " & pFileName, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        _LastFolderSelected = Path.GetDirectoryName(pFileName)
        ConfigManager.Write("ChannelDelayFolder", _LastFolderSelected)
        ' Each file gets a fresh control: its setup narrows the control it is given and keeps the boxes' delays.
        If UctrlChannelDelays1.FileName <> "" Then
            Dim lControl As New uctrlChannelDelays With {.Location = UctrlChannelDelays1.Location, .TabIndex = UctrlChannelDelays1.TabIndex}
            UctrlChannelDelays1.Dispose()
            UctrlChannelDelays1 = lControl
            Me.Controls.Add(lControl)
        End If
        UctrlChannelDelays1.FileName = pFileName
        ' The control narrows to the file's channel count; the window follows it.
        Me.ClientSize = New Size(Math.Max(UctrlChannelDelays1.Right, lblInfo.Right) + 12, Me.ClientSize.Height)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
