''' <summary>
''' Lets the user change application preferences and saves them to an isolated-storage configuration
''' store, copying each value into a matching global as well. The Load handler reads the globals and
''' stored keys into the controls. A flag stops the skin combo from applying a skin while those
''' controls are being filled. After that, choosing a skin applies it at once as a preview. Cancel
''' puts back the skin held in gCurrentLookAndFeel, while Save writes every setting and calls
''' Persist before closing.
''' </summary>
Public Class frmAppPreferences

    ''' <summary>
    ''' Instance of the Isolated Storage Configuration Manager
    ''' Its purpose is to read/write Keys and their values to disk
    ''' </summary>
    Private ConfigManager As IsolatedStorage.ConfigurationManager

    ''' <summary>
    ''' Starts True so that setting cboSkins.Text in the constructor or Load does not start a skin
    ''' preview; Load sets it to False as its last step.
    ''' </summary>
    Private _FormIsLoading As Boolean = True
    ''' <summary>
    ''' An empty value means no skin was picked in this session, and btnSave_Click then leaves the
    ''' stored skin and gCurrentLookAndFeel unchanged.
    ''' </summary>
    Private _SelectedSkin As String = ""
    Private _FolderDialogCompact As Boolean = True

    ''' <summary>
    ''' Holds either "EditValueChanged" or "Leave". Load and the two mode checkboxes keep it in
    ''' step, and btnSave_Click writes it to storage.
    ''' </summary>
    Private _CellUpdateFromTagEditorMode As String

    ''' <summary>
    '''  Class Constructor
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent call.
        Try
            ' The configuration store is keyed by the product name. If this call or applying the
            ' stored skin throws, the Catch falls back to "WXI Darkness" and applies that skin
            ' instead.
            Me.ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
            SetLookAndFeelSkinStyle(gCurrentLookAndFeel)
        Catch ex As Exception
            gCurrentLookAndFeel = "WXI Darkness"
            SetLookAndFeelSkinStyle(gCurrentLookAndFeel)
        End Try

    End Sub

    Private Sub frmAppPreferences_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me._FormIsLoading = True

        ' The combo lists the names that SetLookAndFeelSkinStyle recognises once the "WXI " prefix
        ' is removed.
        With Me.cboSkins.Properties
            .Items.Clear()
            With .Items
                .Add("WXI Darkness")
                .Add("WXI Darkness (wide)")
                .Add("WXI Clearness")
                .Add("WXI Sharpness")
                .Add("WXI Office Black")
                .Add("WXI Office Dark Grey")
                .Add("WXI Office White")
                .Add("WXI Office Colorful")
            End With
        End With

        ' The stored names "DevExpress Style" and "DevExpress Dark Style" are shown as "Windows
        ' Light" and "Windows Dark". cboSkins_SelectedIndexChanged maps them back, and
        ' _FormIsLoading keeps this assignment from applying a skin.
        Select Case gCurrentLookAndFeel
            Case "DevExpress Style"
                cboSkins.Text = "Windows Light"
            Case "DevExpress Dark Style"
                cboSkins.Text = "Windows Dark"
            Case Else
                cboSkins.Text = gCurrentLookAndFeel
        End Select

        ' A value of 0 selects the first option, and any other value selects the second.
        Me.RadioGroup1.SelectedIndex = If(gFolderDialogStyle = 0, 0, 1)

        Me.chkAppendStatsToDR.Checked = gSaveChannelLevelsToDRFile
        Me.chkUseArtistNameInFileNames.Checked = Me.ConfigManager.ReadBoolean("UseArtistInFileName", False)
        gUsePropercaseTags = ConfigManager.ReadBoolean("UsePropercaseTags", False)
        gUseRestrictedWordProperCase = ConfigManager.ReadBoolean("UseRestrictedWordProperCase", False)
        ' The word array is kept in gListOfPropercaseExemptions and shown in the editor joined by
        ' single spaces.
        gListOfPropercaseExemptions = MakePropercaseExemptionsWordArray(gProperCaseWordExemptions)
        Me.meRestrictedWords.EditValue = String.Join(" ", gListOfPropercaseExemptions)
        Me.chkUsePropercaseTags.Checked = gUsePropercaseTags
        Me.chkExlcudeRestrictedWords.Checked = gUseRestrictedWordProperCase
        Me.chkOptInToBetaReleases.Checked = gBetaReleaseOptIn

        ' The stored codes are "space", "-" or ".", and any other value or a missing key falls to
        ' the dot. Checking a box fires its CheckedChanged handler, which clears the other two
        ' boxes.
        Dim _FilenameTrackSeparatorOption As String = Me.ConfigManager.Read("FileNameTrackSeparator", ".").Trim
        Select Case _FilenameTrackSeparatorOption
            Case "space"
                Me.chkUseSeparatorSpace.Checked = True
            Case "-"
                Me.chkUseSeparatorDash.Checked = True
            Case Else ' "."
                Me.chkUseSeparatorDot.Checked = True
        End Select

        ' A missing key or "EditValueChanged" selects EditValueChanged. Any other unknown value is
        ' turned into "Leave", so a later Save writes one of the two known values.
        _CellUpdateFromTagEditorMode = Me.ConfigManager.Read("CellUpdateFromTagEditorMode", "")
        If _CellUpdateFromTagEditorMode = "EditValueChanged" Or _CellUpdateFromTagEditorMode = "" Then
            Me.chkUseEditValueChanged.Checked = True
        ElseIf _CellUpdateFromTagEditorMode = "Leave" Then
            Me.chkUseLeaving.Checked = True
        Else
            _CellUpdateFromTagEditorMode = "Leave"
            Me.chkUseLeaving.Checked = True
        End If

        ' The default is True when the key has never been written.
        Me.chkAutoSaveoDRinChannelVol.Checked = Me.ConfigManager.ReadBoolean("ChannelVolAutoSaveDRfile", True)

        ' Refreshes the example label so it matches the loaded checkboxes. The loading flag is
        ' cleared only after this, so skin previews begin only once every control has its saved
        ' value.
        RefreshFileNameExample()
        Me._FormIsLoading = False
    End Sub

    ''' <summary>
    ''' Has the DevExpress form show itself after initialization rather than at its default point.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode() As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    ''' <summary>
    ''' A name starting with "WXI " has the prefix removed and is matched to a palette. "Darkness
    ''' (wide)" uses the WXI palette and the others use WXICompact. A WXI name with an unknown
    ''' suffix leaves the skin as it is. Any other name, such as "DevExpress Style", gets compact
    ''' Darkness. Any exception is swallowed, so the skin colour globals keep their earlier values.
    ''' </summary>
    Private Sub SetLookAndFeelSkinStyle(pSkinStyleName As String)

        Try
            Dim _SkinStyleName As String = ""
            If pSkinStyleName.StartsWith("WXI ") Then
                _SkinStyleName = pSkinStyleName.Replace("WXI ", "")
                Select Case _SkinStyleName
                    Case "Darkness"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.Darkness)
                    Case "Darkness (wide)"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXI.Darkness)
                    Case "Office Black"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.OfficeBlack)
                    Case "Office Dark Grey"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.OfficeDarkGray)
                    Case "Office White"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.OfficeWhite)
                    Case "Office Colorful"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.OfficeColorful)
                    Case "Clearness"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.Clearness)
                    Case "Sharpness"
                        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.Sharpness)
                End Select
            Else
                DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.Darkness)
            End If
            ' Lets pending messages run after the skin change, before the skin colours are read.
            System.Windows.Forms.Application.DoEvents()

            ' Reads the named colours of the active skin into globals. For example, "Control"
            ' becomes gSkinColorBack.
            Dim _Skin As DevExpress.Skins.Skin = DevExpress.Skins.CommonSkins.GetSkin(DefaultLookAndFeel1.LookAndFeel)

            gSkinColorText = _Skin.Colors("ControlText")
            gSkinColorTextDisabled = _Skin.Colors("DisabledControl")
            gSkinColorHighlight = _Skin.Colors("HighLightText")
            gSkinColorBack = _Skin.Colors("Control")
            gSkinColorBackHighlight = _Skin.Colors("Highlight")

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only previews the skin; nothing is stored until Save. Display names are mapped back to the
    ''' stored style names before the skin is applied.
    ''' </summary>
    Private Sub cboSkins_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSkins.SelectedIndexChanged
        If Not Me._FormIsLoading Then
            Select Case cboSkins.Text
                Case "Windows Light"
                    Me._SelectedSkin = "DevExpress Style"
                Case "Windows Dark"
                    Me._SelectedSkin = "DevExpress Dark Style"
                Case Else
                    Me._SelectedSkin = cboSkins.Text
            End Select
            SetLookAndFeelSkinStyle(Me._SelectedSkin)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' gCurrentLookAndFeel changes only in Save, so this undoes any preview made in this
        ' session.
        SetLookAndFeelSkinStyle(gCurrentLookAndFeel)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each setting is copied into its global and written to the store. Nothing reaches disk until
    ''' Persist runs near the end.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' The first radio option is saved as compact (True) and the second as False.
        gFolderDialogStyle = If(RadioGroup1.SelectedIndex = 0, 0, 1)
        If gFolderDialogStyle = 1 Then
            Me.ConfigManager.Write("FolderDialogStyleCompact", False)
        Else
            Me.ConfigManager.Write("FolderDialogStyleCompact", True)
        End If

        ' The global holds the padded separator used in file names, while the store keeps the
        ' short code that Load reads. For example, dash gives " - " in the global and "-" in the
        ' store.
        If chkUseSeparatorDot.Checked Then
            gFilenameTrackSeparator = ". "
            Me.ConfigManager.Write("FileNameTrackSeparator", ".")
        ElseIf chkUseSeparatorDash.Checked Then
            gFilenameTrackSeparator = " - "
            Me.ConfigManager.Write("FileNameTrackSeparator", "-")
        Else
            gFilenameTrackSeparator = " "
            Me.ConfigManager.Write("FileNameTrackSeparator", "space")
        End If

        gSaveChannelLevelsToDRFile = Me.chkAppendStatsToDR.Checked
        Me.ConfigManager.Write("SaveLevelsToDRFile", gSaveChannelLevelsToDRFile)

        Me.ConfigManager.Write("UseArtistInFileName", Me.chkUseArtistNameInFileNames.Checked)

        ' The value comes from the mode checkboxes and was normalised in Load.
        Me.ConfigManager.Write("CellUpdateFromTagEditorMode", _CellUpdateFromTagEditorMode)
        gCellUpdateFromTagEditorMode = _CellUpdateFromTagEditorMode

        Me.ConfigManager.Write("ChannelVolAutoSaveDRfile", Me.chkAutoSaveoDRinChannelVol.Checked)

        gBetaReleaseOptIn = chkOptInToBetaReleases.Checked
        Me.ConfigManager.Write("OptInToBetaReleseNotifications", gBetaReleaseOptIn)

        gUsePropercaseTags = Me.chkUsePropercaseTags.Checked
        Me.ConfigManager.Write("UsePropercaseTags", gUsePropercaseTags)
        gUseRestrictedWordProperCase = chkExlcudeRestrictedWords.Checked
        Me.ConfigManager.Write("UseRestrictedWordProperCase", gUseRestrictedWordProperCase)
        ' The exemption dictionary is rebuilt from the trimmed text before that text is stored.
        gProperCaseWordExemptions = Me.meRestrictedWords.Text.Trim
        MakeDictionaryOfPropercaseExemptions(gProperCaseWordExemptions)
        Me.ConfigManager.Write("ProperCaseWordExemptions", gProperCaseWordExemptions)

        ' The skin is saved only if one was chosen in this session. Updating gCurrentLookAndFeel
        ' means a later Cancel reverts to this skin.
        If Not _SelectedSkin = "" Then
            gCurrentLookAndFeel = _SelectedSkin
            Try
                Me.ConfigManager.Write("LookAndFeelSkinStyle", _SelectedSkin)
            Catch ex As Exception
            End Try
        End If


        ' A failure in Persist is ignored. The globals are already updated, so this session uses
        ' the new values even if writing to disk fails.
        Try
            Me.ConfigManager.Persist()
        Catch ex As Exception
        End Try

        System.Windows.Forms.Application.DoEvents()

        Me.Close()

    End Sub

    Private Sub chkUseArtistNameInFileNames_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseArtistNameInFileNames.CheckedChanged
        RefreshFileNameExample()
    End Sub

    ''' <summary>
    ''' The three separator boxes act like a radio group, since checking one clears the others. If
    ''' the user unchecks the checked box and none is left checked, both the label and Save fall
    ''' through to the space separator.
    ''' </summary>
    Private Sub chkUseSeparatorDot_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSeparatorDot.CheckedChanged
        If Me.chkUseSeparatorDot.Checked Then
            Me.chkUseSeparatorDash.Checked = False
            Me.chkUseSeparatorSpace.Checked = False
        End If
        RefreshFileNameExample()
    End Sub

    Private Sub chkUseSeparatorDash_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSeparatorDash.CheckedChanged
        If Me.chkUseSeparatorDash.Checked Then
            Me.chkUseSeparatorDot.Checked = False
            Me.chkUseSeparatorSpace.Checked = False
        End If
        RefreshFileNameExample()
    End Sub

    Private Sub chkUseSeparatorSpace_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSeparatorSpace.CheckedChanged
        If Me.chkUseSeparatorSpace.Checked Then
            Me.chkUseSeparatorDot.Checked = False
            Me.chkUseSeparatorDash.Checked = False
        End If
        RefreshFileNameExample()
    End Sub

    ''' <summary>
    ''' Shows the file name the current options would give. For example, dot with artist shows "01.
    ''' Artist Name - Song Title.flac", and dash without artist shows "01 - Song Title.flac".
    ''' </summary>
    Private Sub RefreshFileNameExample()
        Dim _TrackSeparator As String
        If Me.chkUseSeparatorDot.Checked Then
            _TrackSeparator = ". "
        ElseIf Me.chkUseSeparatorDash.Checked Then
            _TrackSeparator = " - "
        Else
            _TrackSeparator = " "
        End If
        If Me.chkUseArtistNameInFileNames.Checked Then
            Me.lblFileNameExample.Text = "01" & _TrackSeparator & "Artist Name - Song Title.flac"
        Else
            Me.lblFileNameExample.Text = "01" & _TrackSeparator & "Song Title.flac"
        End If
    End Sub

    ''' <summary>
    ''' The two mode boxes clear each other. Unchecking one does not change
    ''' _CellUpdateFromTagEditorMode, so the last mode chosen stays in force.
    ''' </summary>
    Private Sub chkUseEditValueChanged_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseEditValueChanged.CheckedChanged
        If Me.chkUseEditValueChanged.Checked Then
            _CellUpdateFromTagEditorMode = "EditValueChanged"
            Me.chkUseLeaving.Checked = False
        End If
    End Sub

    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseLeaving.CheckedChanged
        If Me.chkUseLeaving.Checked Then
            _CellUpdateFromTagEditorMode = "Leave"
            Me.chkUseEditValueChanged.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The exemption checkbox can be used only while proper-case tags are on. Its own checked state
    ''' is not cleared when it is disabled.
    ''' </summary>
    Private Sub chkUsePropercaseTags_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsePropercaseTags.CheckedChanged
        Me.chkExlcudeRestrictedWords.Enabled = Me.chkUsePropercaseTags.Checked
    End Sub

    Private Sub chkExlcudeRestrictedWords_CheckedChanged(sender As Object, e As EventArgs) Handles chkExlcudeRestrictedWords.CheckedChanged
        ' The word list can be edited only while the exemption checkbox is checked.
        Me.meRestrictedWords.Enabled = Me.chkExlcudeRestrictedWords.Checked
    End Sub

    Private Sub meRestrictedWords_EditValueChanged(sender As Object, e As EventArgs) Handles meRestrictedWords.EditValueChanged

    End Sub

    Private Sub chkAppendStatsToDR_CheckedChanged(sender As Object, e As EventArgs) Handles chkAppendStatsToDR.CheckedChanged

    End Sub
End Class
