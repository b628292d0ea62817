''' <summary>
''' Shows and edits the channel volume preferences: auto-saving channel levels to the DR file, the
''' temp folder, reading waveforms from FLAC, and showing processing time. On load the form reads
''' each setting through the configuration manager made in the constructor. On save it copies the
''' controls into the matching global variables, writes the same values back under the same keys and
''' persists them. Browsing for a folder writes and persists the temp folder at once, so that choice
''' stays even if the form is then cancelled. The Windows-default check box turns the custom folder
''' controls on or off.
''' </summary>
Public Class frmChannelVolumePreferences

    Private ConfigManager As IsolatedStorage.ConfigurationManager
    Private _TempFolder As String = ""
    Private _ReadFlacFile As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmAppPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        chkAutoSaveoDRinChannelVol.Checked = ConfigManager.ReadBoolean("ChannelVolAutoSaveDRfile", "1")
        chkUseWindowsDefault.Checked = ConfigManager.ReadBoolean("ChannelVolUseWindowsTemp", "1")
        _TempFolder = ConfigManager.Read("ChannelVolTempFolder", "")
        ' An empty stored folder leaves the text box as it was rather than blanking it.
        If _TempFolder <> "" Then txtTempFolder.Text = _TempFolder
        _ReadFlacFile = ConfigManager.ReadBoolean("ChannelVolWavformReadFLAC", "1")
        If _ReadFlacFile Then
            ' Index 0 means read FLAC and 1 means not, and btnSave_Click maps the index back the
            ' same way.
            RadioGroup1.SelectedIndex = 0
        Else
            RadioGroup1.SelectedIndex = 1
        End If

        chkDisplayProcessingTime.Checked = ConfigManager.ReadBoolean("ChannelVolWavformTime", "0")
        Try
           ' The note follows the saved global, not the check box. For a temp path on C:\ the root
           ' C:\ becomes C:, and the text gains " (Currently on C: drive)".
           If gUseWindowsDefaultTempFolder Then chkUseWindowsDefault.Text &= " (Currently on " & IO.Path.GetPathRoot(FileIO.SpecialDirectories.Temp).Replace(":\", ":") & " drive)"
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        gSaveChannelLevelsToDRFile = chkAutoSaveoDRinChannelVol.Checked
        gUseWindowsDefaultTempFolder = chkUseWindowsDefault.Checked
        gTempFolderName = txtTempFolder.Text.Trim
        If RadioGroup1.SelectedIndex = 0 Then
            gReadFlacFile = True
        Else
            gReadFlacFile = False
        End If
        gDisplayWavProcessingTime = chkDisplayProcessingTime.Checked

        ConfigManager.Write("ChannelVolAutoSaveDRfile", gSaveChannelLevelsToDRFile)
        ConfigManager.Write("ChannelVolUseWindowsTemp", gUseWindowsDefaultTempFolder)
        ConfigManager.Write("ChannelVolTempFolder", gTempFolderName)
        ConfigManager.Write("ChannelVolWavformReadFLAC", gReadFlacFile)
        ConfigManager.Write("ChannelVolWavformTime", chkDisplayProcessingTime.Checked)
        ' A failed persist is ignored, and the globals already hold the new values for this
        ' session.
        Try : ConfigManager.Persist() : Catch ex As Exception : End Try
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        Try
            XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                Dim diSelectedDir As New IO.DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                txtTempFolder.Text = diSelectedDir.FullName
                ConfigManager.Write("ChannelVolTempFolder", diSelectedDir.FullName)
                ConfigManager.Persist()
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub chkUseWindowsDefault_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseWindowsDefault.CheckedChanged
        ' This also runs when Load changes Checked, so the folder controls match the stored
        ' setting.
        lblFolder.Enabled = Not chkUseWindowsDefault.Checked
        txtTempFolder.Enabled = Not chkUseWindowsDefault.Checked
        btnBrowse.Enabled = Not chkUseWindowsDefault.Checked
    End Sub

End Class
