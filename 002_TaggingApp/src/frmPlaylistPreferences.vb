' A dialog that loads playlist path and retagging options from an application-wide configuration
' store into check boxes and a combo box, shows a sample path in the chosen format, and writes the
' options back only when Save is clicked. On load, each key is read with its default, then the
' sample label is built. Each check box and combo change handler reruns the same preview routine,
' so the sample follows the user's edits. Cancel closes without writing anything. The key strings
' used on load and on save must match exactly.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DevExpress.XtraEditors

Public Class frmPlaylistPreferences

    ''' <summary>
    ''' Got once in the constructor, keyed by the application's product name, and shared by load and
    ''' save.
    ''' </summary>
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Public Sub FormLoad() Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)

        chkUseForwardSlashes.Checked = ConfigManager.ReadBoolean("PLPrefsUseForwardSlashes")
        ' A missing key yields "Absolute"; any other text is treated as relative by the preview.
        cboAboluteOrRelative.Text = ConfigManager.Read("PLPrefsAbsoluteOrRelative", "Absolute")
        chkRemoveDrive.Checked = ConfigManager.ReadBoolean("PLPrefsRemoveDrive")
        ' Play time is the only option that defaults to checked; the rest default to unchecked.
        chkGetFilePlayTime.Checked = ConfigManager.ReadBoolean("PLGetFilePlayTime", True)
        chkReTagToVariousArtists.Checked = ConfigManager.ReadBoolean("PLReTagVariousArtists", False)
        chkReTagSongTitle.Checked = ConfigManager.ReadBoolean("PLReTagSongTitle", False)
        chkReTagTrackNo.Checked = ConfigManager.ReadBoolean("PLReTagTrackNo", False)
        chkReTagAlbumName.Checked = ConfigManager.ReadBoolean("PLReTagAlbumName", False)
        chkReNumberFiles.Checked = ConfigManager.ReadBoolean("PLReNumberFiles", False)
        chkRenameFilesAfterCopy.Checked = ConfigManager.ReadBoolean("PLRenameFiles", False)

        Application.DoEvents()

        SetExampleTextBasedOnSettings()
    End Sub

    Private Sub SetExampleTextBasedOnSettings()
        Dim Example As String

        ' Example: Relative plus forward slashes gives "../Music/AlbumFolder/SongFile.flac"; the
        ' remove-drive box has no effect on a relative path.
        If cboAboluteOrRelative.Text = "Absolute" Then
            If chkRemoveDrive.Checked Then
                Example = "\Music\AlbumFolder\SongFile.flac"
            Else
                Example = "C:\Music\AlbumFolder\SongFile.flac"
            End If
        Else
            Example = "..\Music\AlbumFolder\SongFile.flac"
        End If
        ' The slash swap runs last, so it covers every prefix chosen above.
        If chkUseForwardSlashes.Checked Then
            Example = Example.Replace("\", "/")
        End If
        lblExample.Text = Example
    End Sub

    Private Sub chkUseForwardSlashes_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseForwardSlashes.CheckedChanged
        SetExampleTextBasedOnSettings()
    End Sub

    Private Sub chkRemoveDrive_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveDrive.CheckedChanged
        SetExampleTextBasedOnSettings()
    End Sub

    Private Sub cboAboluteOrRelative_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAboluteOrRelative.SelectedIndexChanged
        ' Removing the drive only applies to absolute paths, so the box is disabled otherwise, but
        ' its checked state is kept and still saved.
        If cboAboluteOrRelative.Text = "Absolute" Then
            chkRemoveDrive.Enabled = True
        Else
            chkRemoveDrive.Enabled = False
        End If
        SetExampleTextBasedOnSettings()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No writes happen here, so any edits made in the dialog are discarded.
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Booleans are stored as the text "True" or "False" through CStr.
        ConfigManager.Write("PLPrefsUseForwardSlashes", CStr(chkUseForwardSlashes.Checked))
        ' Trimmed so that the comparisons with "Absolute" still match after a reload.
        ConfigManager.Write("PLPrefsAbsoluteOrRelative", cboAboluteOrRelative.Text.Trim)
        ConfigManager.Write("PLPrefsRemoveDrive", CStr(chkRemoveDrive.Checked))
        ConfigManager.Write("PLGetFilePlayTime", CStr(chkGetFilePlayTime.Checked))
        ConfigManager.Write("PLReTagVariousArtists", CStr(chkReTagToVariousArtists.Checked))
        ConfigManager.Write("PLReTagSongTitle", CStr(chkReTagSongTitle.Checked))
        ConfigManager.Write("PLReTagTrackNo", CStr(chkReTagTrackNo.Checked))
        ConfigManager.Write("PLReTagAlbumName", CStr(chkReTagAlbumName.Checked))
        ConfigManager.Write("PLReNumberFiles", CStr(chkReNumberFiles.Checked))
        ConfigManager.Write("PLRenameFiles", CStr(chkRenameFilesAfterCopy.Checked))

        ConfigManager.WriteFormSettings(Me)
        ' Persist runs after all writes, so the stored copy holds every option together.
        ConfigManager.Persist()
        Me.Close()
    End Sub
End Class
