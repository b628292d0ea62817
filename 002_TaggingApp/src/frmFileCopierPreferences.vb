' Lets the user view and edit file copier preferences held by a ConfigurationManager, which the
' constructor obtains by product name. On load, the saved CSV export folder and four copy-filter
' flags are read into the controls, defaulting to empty text and False. Save writes each value
' back, records the form's own settings, then calls Persist before closing. Cancel closes without
' writing, so any edits are dropped.
Imports DevExpress.XtraEditors
Imports TaggingApp.IsolatedStorage

Public Class frmFileCopierPreferences

    Private ConfigManager As ConfigurationManager

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)

    End Sub

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Sub FormLoad() Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)

        Me.txtCSVExportFolder.Text = ConfigManager.Read("CSVExportFolder", "")

        chkExcludeExtrafanart.Checked = ConfigManager.ReadBoolean("FileManagerExcludeExtraFanArtFolder", False)
        ' The checkbox named for copying only media files maps to the key that excludes images,
        ' and the metadata-only box maps to the key that excludes media files.
        chkCopyOnlyMediaFiles.Checked = ConfigManager.ReadBoolean("FileManagerExcludeImages", False)
        chkCopyMetadataFilesOnly.Checked = ConfigManager.ReadBoolean("FileManagerExcludeMediaFiles", False)

        chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Checked = ConfigManager.ReadBoolean("FileManagerCopyArtistMetadataOnly", False)

    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
        ' The dialog starts at the typed folder only when the trimmed text is non-blank and the
        ' directory exists; otherwise SelectedPath is left unchanged.
        If txtCSVExportFolder.Text.Trim <> "" Then
            ' Check to see if a path already exists in the text box
            If IO.Directory.Exists(txtCSVExportFolder.Text.Trim) Then

                XtraFolderBrowserDialog1.SelectedPath = txtCSVExportFolder.Text.Trim

            End If

        End If

        ' An error raised while showing the dialog is shown in a message box instead of being
        ' thrown, and the text box keeps its current value.
        Try
            If XtraFolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.
                                                  DialogResult.OK Then
                txtCSVExportFolder.Text = XtraFolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ConfigManager.Write("CSVExportFolder", txtCSVExportFolder.Text.Trim)

        ' The flags are stored as text via CStr, under the same keys FormLoad reads with
        ' ReadBoolean.
        ConfigManager.Write("FileManagerExcludeExtraFanArtFolder", CStr(chkExcludeExtrafanart.Checked))
        ConfigManager.Write("FileManagerExcludeImages", CStr(chkCopyOnlyMediaFiles.Checked))
        ConfigManager.Write("FileManagerExcludeMediaFiles", CStr(chkCopyMetadataFilesOnly.Checked))
        ConfigManager.Write("FileManagerCopyArtistMetadataOnly", CStr(chkCopyArtistMetadataOnlyNoAlbumArtsEtc.Checked))

        ConfigManager.WriteFormSettings(Me)
        ' Persist runs last, after every Write and the form settings.
        ConfigManager.Persist()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()

    End Sub

    Private Sub FormLoad(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub chkCopyOnlyMediaFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkCopyOnlyMediaFiles.CheckedChanged

    End Sub
End Class
