''' <summary>
''' Sets up a preferences dialog for extracting audio. The constructor reads the stored root-folder
''' choice and sub-folder template from the configuration manager. It also binds a two-column table
''' of audio codec/channel rows to the grid, whose second column edits through a combo box listing
''' the extraction type descriptions, and Load then fills that table. The two root-folder checkboxes
''' are kept mutually exclusive and switch the user-defined folder controls on or off, while the tag
''' checkboxes add or remove placeholder tokens in the sub-folder template. Each template edit
''' refreshes a sample folder name in a label, and Save writes the form settings and persists them
''' before closing.
''' </summary>
Public Class frmExtractAudioPrefs
    Private ConfigManager As IsolatedStorage.ConfigurationManager
    Private mdtStreams As DataTable
    Private oMatroskaAudioExtractionHelper As New VelsaVo.MatroskaAudioExtraction
    Private _FormIsLoading As Boolean = True
    Private _SelectedSkin As String = ""
    Private _FolderDialogCompact As Boolean = True

    Private _CellUpdateFromTagEditorMode As String
    ''' <summary>
    ''' Declared as Object, so calls on it such as DropDownRows and Items.Add are bound at run time
    ''' rather than checked at compile time.
    ''' </summary>
    Private RepEditCombo As Object = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()

    Public Sub New()
        InitializeComponent()
        ' The configuration manager is looked up by the application's product name, and Save uses
        ' the same instance.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        RepEditCombo = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        GridControl1.ForceInitialize()
        GridControl1.RepositoryItems.Add(RepEditCombo)

        ' With no stored value the default is True, so the source-folder option is selected the
        ' first time the dialog opens; exactly one of the two checkboxes is set here.
        gExtAudioOutputFolderUseSource = ConfigManager.ReadBoolean("ExtAudioOutputFolderUseSource", True)
        If gExtAudioOutputFolderUseSource Then
            chkUseSourceRootFolder.Checked = True
        Else
            chkUseUserDefinedRootFolder.Checked = True
        End If
        ' Syncs the folder controls with whichever box was just checked, so they start in the
        ' matching state.
        EnbableDisableUserDefinedFolderControls(chkUseUserDefinedRootFolder.Checked)

        gExtAudioSubFolderDefinition = ConfigManager.Read("ExtAudioSubFolderDefinition", "{ARTIST NAME} - {ALBUM NAME} {YEAR}")
        Me.txtSubFolderDefinition.Text = gExtAudioSubFolderDefinition
        lblSubFolderNameExample.Text = gExtAudioSubFolderDefinition
        ' Each token is swapped for a fixed sample value, with the year in parentheses, and "
        ' (Atmos)" is appended. The default template thus shows as artist, " - ", album, " (1979)
        ' (Atmos)".
        lblSubFolderNameExample.Text = txtSubFolderDefinition.Text.Replace("{ARTIST NAME}", "Pink Floyd").Replace("{ALBUM NAME}", "The Wall").Replace("{YEAR}", "(1979)") & " (Atmos)"

        ' Load fills rows by index, so CodecChannels must stay column 0 and AudioExtractionType
        ' column 1.
        mdtStreams = New DataTable
        With mdtStreams.Columns
            .Add("CodecChannels", GetType(String))
            .Add("AudioExtractionType", GetType(String))
        End With
        GridControl1.DataSource = mdtStreams
        With GridView1
            .OptionsBehavior.Editable = True
            .Columns("CodecChannels").Caption = "Audio Codec/Channels"
            .Columns("CodecChannels").Visible = True

            .OptionsBehavior.Editable = True
            .Columns("AudioExtractionType").Visible = True
            .Columns("AudioExtractionType").Caption = "Audio Extraction Type"
            .Columns("AudioExtractionType").OptionsColumn.ReadOnly = False
            .Columns("AudioExtractionType").OptionsColumn.AllowEdit = True
            .Columns("AudioExtractionType").ColumnEdit = RepEditCombo

            Dim audioExtractionTypes = oMatroskaAudioExtractionHelper.MatroskaAudioExtractionTypes
            ' Setting the row count to the number of types shows the whole list without scrolling.
            RepEditCombo.DropDownRows = audioExtractionTypes.Count
            For Each oExtractType As VelsaVo.AudioExtractionType In audioExtractionTypes
                RepEditCombo.Items.Add(oExtractType.Description)
            Next
        End With

    End Sub

    Private Sub frmExtractAudioPrefs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Adds one row per codec/channel entry from the helper, each with an empty extraction type
        ' that the user picks in the grid.
        For Each oCodecChannelItem As VelsaVo.MediaStreamAudioCodecChannelsInfo In oMatroskaAudioExtractionHelper.MatroskaAudioStreamCodecChannels
            Dim dr As DataRow = mdtStreams.NewRow
            dr(0) = oCodecChannelItem.CodecChannels
            dr(1) = ""
            mdtStreams.Rows.Add(dr)
        Next
    End Sub

    Private Sub chkUseSourceRootFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSourceRootFolder.CheckedChanged
        ' Checking the source option clears the user-defined one. Unchecking it does not check the
        ' other, so both can end up unchecked with the user-defined controls disabled.
        If chkUseSourceRootFolder.Checked = True AndAlso chkUseUserDefinedRootFolder.Checked = True Then
            chkUseUserDefinedRootFolder.Checked = False
        End If
        EnbableDisableUserDefinedFolderControls(chkUseUserDefinedRootFolder.Checked)
    End Sub

    Private Sub chkUseUserDefinedRootFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseUserDefinedRootFolder.CheckedChanged
        If chkUseUserDefinedRootFolder.Checked = True Then
            chkUseSourceRootFolder.Checked = False
        End If
        EnbableDisableUserDefinedFolderControls(chkUseUserDefinedRootFolder.Checked)
    End Sub

    ''' <summary>
    ''' True enables the label, root-folder text box and browse button, and False disables them.
    ''' </summary>
    Private Sub EnbableDisableUserDefinedFolderControls(pValue As Boolean)
        Me.lblOutputSubFolder.Enabled = pValue
        Me.txtOutputRootFolder.Enabled = pValue
        Me.btnBrowse.Enabled = pValue
    End Sub

    ''' <summary>
    ''' Appends a token to the trimmed template with one space, or none if the template is empty,
    ''' then normalises separators. For example "{ARTIST NAME}" plus "{ALBUM NAME}" gives "{ARTIST
    ''' NAME} {ALBUM NAME}", which becomes "{ARTIST NAME} - {ALBUM NAME}". It refreshes the sample
    ''' label and returns the new template for the caller to put in the text box.
    ''' </summary>
    Private Function UpdateSubFolderDefinition(pValue As String) As String
        Dim SubFolderDefinition As String = Me.txtSubFolderDefinition.Text.Trim
        If SubFolderDefinition.EndsWith(" ") Or SubFolderDefinition = "" Then
            SubFolderDefinition &= pValue
        Else
            SubFolderDefinition &= " " & pValue
        End If
        SubFolderDefinition = SubFolderDefinition.Replace("}{", "} {").Replace("{ARTIST NAME} {ALBUM NAME}", "{ARTIST NAME} - {ALBUM NAME}")

        Dim strExample As String = SubFolderDefinition
        strExample = strExample.Replace("{ARTIST NAME}", "Pink Floyd").Replace("{ALBUM NAME}", "The Wall").Replace("{YEAR}", "(1979)")
        Me.lblSubFolderNameExample.Text = (strExample & " (Atmos)").Trim

        Return SubFolderDefinition
    End Function

    Private Sub chkUseArtistNameInFileNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseArtistNameInFolderName.CheckedChanged
        If chkUseArtistNameInFolderName.Checked = True Then
            ' The token is added only when absent, so checking the box again never duplicates it.
            If Not txtSubFolderDefinition.Text.Contains("{ARTIST NAME}") Then Me.txtSubFolderDefinition.Text = UpdateSubFolderDefinition("{ARTIST NAME}")
        Else
            ' The form with the " - " separator is removed first, so "{ARTIST NAME} - {ALBUM
            ' NAME}" reduces to "{ALBUM NAME}" rather than "- {ALBUM NAME}".
            Me.txtSubFolderDefinition.Text = txtSubFolderDefinition.Text.Replace("{ARTIST NAME} - ", "").Replace("{ARTIST NAME}", "").Trim
        End If
    End Sub

    Private Sub chkUseAlbumtNameInFolderName_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseAlbumtNameInFolderName.CheckedChanged
        If chkUseAlbumtNameInFolderName.Checked = True Then
            If Not txtSubFolderDefinition.Text.Contains("{ALBUM NAME}") Then Me.txtSubFolderDefinition.Text = UpdateSubFolderDefinition("{ALBUM NAME}")
        Else
            Me.txtSubFolderDefinition.Text = txtSubFolderDefinition.Text.Replace("{ALBUM NAME}", "").Trim
        End If
    End Sub

    Private Sub chkUseYearNameInFolderName_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseYearNameInFolderName.CheckedChanged
        If chkUseYearNameInFolderName.Checked = True Then
            If Not txtSubFolderDefinition.Text.Contains("{YEAR}") Then Me.txtSubFolderDefinition.Text = UpdateSubFolderDefinition("{YEAR}")
        Else
            Me.txtSubFolderDefinition.Text = txtSubFolderDefinition.Text.Replace("{YEAR}", "").Trim
        End If
    End Sub

    Private Sub chkUseSourceFilesFolderName_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSourceFilesFolderName.CheckedChanged
        If chkUseSourceFilesFolderName.Checked = True Then
            ' This replaces the whole template rather than appending, so any artist, album or year
            ' tokens are dropped.
            Me.txtSubFolderDefinition.Text = "{SOURCE FOLDER}"
        Else
            Me.txtSubFolderDefinition.Text = txtSubFolderDefinition.Text.Replace("{SOURCE FOLDER}", "").Trim
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Settings are read from the form's controls and then persisted, so the write must come
        ' before Persist.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closes without calling the configuration manager, so changes made in the dialog are not
        ' stored.
        Me.Close()
    End Sub

    Private Sub txtSubFolderDefinition_EditValueChanged(sender As Object, e As EventArgs) Handles txtSubFolderDefinition.EditValueChanged
        ' Uses the same sample substitution as the constructor and UpdateSubFolderDefinition. The
        ' final Trim means an empty template shows just "(Atmos)".
        Dim strExample As String = Me.txtSubFolderDefinition.Text.Trim
        strExample = strExample.Replace("{ARTIST NAME}", "Pink Floyd").Replace("{ALBUM NAME}", "The Wall").Replace("{YEAR}", "(1979)")
        Me.lblSubFolderNameExample.Text = (strExample & " (Atmos)").Trim
    End Sub
End Class
