''' <summary>
''' Lets the user choose where batch splitting works: in the source folder, or in a temp folder
''' where the source is either copied or chapters are created, plus a merge mode. Load reads each
''' choice from a configuration manager obtained by product name and then greys or enables the temp
''' options to match. Save writes every choice back, stores the form settings, calls Persist and
''' closes. The radio-button handlers keep each pair of choices mutually exclusive in code.
''' </summary>
Public Class frmBatchSplitPreferences

    Private ConfigManager As IsolatedStorage.ConfigurationManager
    Sub New()
        InitializeComponent()
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property
    Public Sub FormLoad() Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)
        ' With nothing stored, the source folder is selected and the temp folder is not, so the
        ' temp options start disabled.
        rbtnUseSourceFolder.Checked = ConfigManager.ReadBoolean("BSplitPrefUseSource", True)
        rbtnUseTempFolder.Checked = ConfigManager.ReadBoolean("BSplitPrefUseTemp", False)
        txtTempFolder.Text = ConfigManager.Read("BSplitTempFolder", "")
        rbtnCopySourceToTemp.Checked = ConfigManager.ReadBoolean("BSplitCopySource", False)
        rbtnCreateChaptersInTemp.Checked = ConfigManager.ReadBoolean("BSplitCreateInTemp", True)
        cboMergeAppendMode.Text = ConfigManager.Read("MKVMergeMode", "track")
        Application.DoEvents()
        SetUIControls()
    End Sub

    ''' <summary>
    ''' Only the source-folder button is checked; text colours are set from the skin alongside
    ''' Enabled so both options look greyed out.
    ''' </summary>
    Private Sub SetUIControls()
        If rbtnUseSourceFolder.Checked Then
            pnlTempOptions.Enabled = False
            rbtnCopySourceToTemp.ForeColor = gSkinColorTextDisabled
            rbtnCreateChaptersInTemp.ForeColor = gSkinColorTextDisabled
        Else
            pnlTempOptions.Enabled = True
            rbtnCopySourceToTemp.ForeColor = gSkinColorText
            rbtnCreateChaptersInTemp.ForeColor = gSkinColorText
        End If

    End Sub
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        ' A blank or missing folder is not passed on, so the dialog opens at its own default path.
        If txtTempFolder.Text.Trim() <> "" AndAlso IO.Directory.Exists(txtTempFolder.Text.Trim()) Then
            XtraFolderBrowserDialog1.SelectedPath = txtTempFolder.Text.Trim()
        End If

        Try
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                txtTempFolder.Text = XtraFolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub rbtnUseSourceFolder_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnUseSourceFolder.CheckedChanged
        ' Clearing the other button raises its handler too, which runs SetUIControls again with
        ' the same result.
        If rbtnUseSourceFolder.Checked Then rbtnUseTempFolder.Checked = False
        SetUIControls()
    End Sub

    Private Sub rbtnUseTempFolder_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnUseTempFolder.CheckedChanged
        If rbtnUseTempFolder.Checked Then rbtnUseSourceFolder.Checked = False
        SetUIControls()
    End Sub

    Private Sub rbtnCopySourceToTemp_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnCopySourceToTemp.CheckedChanged
        ' The two handlers call each other once. Checking copy sets create to False, and that
        ' handler sets copy to True, which is no change, so no further event is raised.
        rbtnCreateChaptersInTemp.Checked = Not rbtnCopySourceToTemp.Checked
    End Sub

    Private Sub rbtnCreateChaptersInTemp_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnCreateChaptersInTemp.CheckedChanged
        rbtnCopySourceToTemp.Checked = Not rbtnCreateChaptersInTemp.Checked
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Booleans are stored as their CStr text and read back through ReadBoolean on the next
        ' load.
        ConfigManager.Write("BSplitPrefUseSource", CStr(rbtnUseSourceFolder.Checked))
        ConfigManager.Write("BSplitPrefUseTemp", CStr(rbtnUseTempFolder.Checked))
        ConfigManager.Write("BSplitTempFolder", txtTempFolder.Text.Trim)

        ConfigManager.Write("BSplitCopySource", CStr(rbtnCopySourceToTemp.Checked))
        ConfigManager.Write("BSplitCreateInTemp", CStr(rbtnCreateChaptersInTemp.Checked))
        ConfigManager.Write("MKVMergeMode", cboMergeAppendMode.Text.Trim)
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel makes no Write calls, so the stored values stay as they were loaded.
        Me.Close()
    End Sub
End Class
