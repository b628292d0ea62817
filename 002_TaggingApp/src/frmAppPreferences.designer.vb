Imports DevExpress

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAppPreferences
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmAppPreferences))
        btnCancel = New XtraEditors.SimpleButton()
        btnSave = New XtraEditors.SimpleButton()
        LabelControl1 = New XtraEditors.LabelControl()
        GroupControl1 = New XtraEditors.GroupControl()
        LabelControl3 = New XtraEditors.LabelControl()
        RadioGroup1 = New XtraEditors.RadioGroup()
        LabelControl2 = New XtraEditors.LabelControl()
        cboSkins = New XtraEditors.ComboBoxEdit()
        DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(components)
        chkAppendStatsToDR = New XtraEditors.CheckEdit()
        chkUseArtistNameInFileNames = New XtraEditors.CheckEdit()
        lblFileNameExample = New XtraEditors.LabelControl()
        chkAutoSaveoDRinChannelVol = New XtraEditors.CheckEdit()
        cboAudioOutputDevices = New XtraEditors.ComboBoxEdit()
        LabelControl4 = New XtraEditors.LabelControl()
        GroupControl2 = New XtraEditors.GroupControl()
        GroupControl3 = New XtraEditors.GroupControl()
        meRestrictedWords = New XtraEditors.MemoEdit()
        chkExlcudeRestrictedWords = New XtraEditors.CheckEdit()
        chkUsePropercaseTags = New XtraEditors.CheckEdit()
        chkUseSeparatorSpace = New XtraEditors.CheckEdit()
        chkUseLeaving = New XtraEditors.CheckEdit()
        chkUseEditValueChanged = New XtraEditors.CheckEdit()
        LabelControl8 = New XtraEditors.LabelControl()
        LabelControl7 = New XtraEditors.LabelControl()
        LabelControl5 = New XtraEditors.LabelControl()
        chkUseSeparatorDash = New XtraEditors.CheckEdit()
        chkUseSeparatorDot = New XtraEditors.CheckEdit()
        chkOptInToBetaReleases = New XtraEditors.CheckEdit()
        LabelControl6 = New XtraEditors.LabelControl()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(RadioGroup1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboSkins.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkAppendStatsToDR.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseArtistNameInFileNames.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkAutoSaveoDRinChannelVol.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(cboAudioOutputDevices.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl2, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl2.SuspendLayout()
        CType(GroupControl3, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl3.SuspendLayout()
        CType(meRestrictedWords.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkExlcudeRestrictedWords.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUsePropercaseTags.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseSeparatorSpace.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseLeaving.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseEditValueChanged.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseSeparatorDash.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkUseSeparatorDot.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(chkOptInToBetaReleases.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(463, 642)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(80, 24)
        btnCancel.TabIndex = 13
        btnCancel.Text = "Cancel"
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.Location = New Point(377, 642)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(80, 24)
        btnSave.TabIndex = 12
        btnSave.Text = "Save"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(27, 34)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(23, 13)
        LabelControl1.TabIndex = 72
        LabelControl1.Text = "Skin:"
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl1.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupControl1.AppearanceCaption.Options.UseFont = True
        GroupControl1.Controls.Add(LabelControl3)
        GroupControl1.Controls.Add(RadioGroup1)
        GroupControl1.Controls.Add(LabelControl2)
        GroupControl1.Controls.Add(cboSkins)
        GroupControl1.Controls.Add(LabelControl1)
        GroupControl1.Location = New Point(14, 58)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(529, 119)
        GroupControl1.TabIndex = 73
        GroupControl1.Text = "Look && Feel"
        ' 
        ' LabelControl3
        ' 
        LabelControl3.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic)
        LabelControl3.Appearance.Options.UseFont = True
        LabelControl3.Location = New Point(124, 91)
        LabelControl3.Name = "LabelControl3"
        LabelControl3.Size = New Size(185, 13)
        LabelControl3.TabIndex = 76
        LabelControl3.Text = "Compact recommended for most users"
        ' 
        ' RadioGroup1
        ' 
        RadioGroup1.Location = New Point(131, 61)
        RadioGroup1.Name = "RadioGroup1"
        RadioGroup1.Properties.Columns = 2
        RadioGroup1.Properties.Items.AddRange(New XtraEditors.Controls.RadioGroupItem() {New XtraEditors.Controls.RadioGroupItem(0, "Compact Layout"), New XtraEditors.Controls.RadioGroupItem(1, "Wide Layout")})
        RadioGroup1.Size = New Size(275, 24)
        RadioGroup1.TabIndex = 75
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(27, 67)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(93, 13)
        LabelControl2.TabIndex = 74
        LabelControl2.Text = "Folder Dialog Style:"
        ' 
        ' cboSkins
        ' 
        cboSkins.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        cboSkins.Location = New Point(131, 32)
        cboSkins.Name = "cboSkins"
        cboSkins.Properties.Buttons.AddRange(New XtraEditors.Controls.EditorButton() {New XtraEditors.Controls.EditorButton(XtraEditors.Controls.ButtonPredefines.Combo)})
        cboSkins.Properties.DropDownRows = 8
        cboSkins.Properties.TextEditStyle = XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboSkins.Size = New Size(245, 28)
        cboSkins.TabIndex = 73
        ' 
        ' DefaultLookAndFeel1
        ' 
        DefaultLookAndFeel1.LookAndFeel.SkinName = "WXI"
        ' 
        ' chkAppendStatsToDR
        ' 
        chkAppendStatsToDR.Location = New Point(23, 54)
        chkAppendStatsToDR.Margin = New Padding(3, 2, 3, 2)
        chkAppendStatsToDR.Name = "chkAppendStatsToDR"
        chkAppendStatsToDR.Properties.Caption = "When Creating DR files - Append File Audio Stats"
        chkAppendStatsToDR.Size = New Size(367, 22)
        chkAppendStatsToDR.TabIndex = 75
        ' 
        ' chkUseArtistNameInFileNames
        ' 
        chkUseArtistNameInFileNames.Location = New Point(24, 158)
        chkUseArtistNameInFileNames.Margin = New Padding(3, 2, 3, 2)
        chkUseArtistNameInFileNames.Name = "chkUseArtistNameInFileNames"
        chkUseArtistNameInFileNames.Properties.Caption = "Use Artist Name in File Names"
        chkUseArtistNameInFileNames.Size = New Size(278, 22)
        chkUseArtistNameInFileNames.TabIndex = 76
        ' 
        ' lblFileNameExample
        ' 
        lblFileNameExample.Appearance.Font = New Font("Courier New", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblFileNameExample.Appearance.Options.UseFont = True
        lblFileNameExample.Location = New Point(124, 252)
        lblFileNameExample.Name = "lblFileNameExample"
        lblFileNameExample.Size = New Size(238, 15)
        lblFileNameExample.TabIndex = 77
        lblFileNameExample.Text = "01.  Artist Name - Song Title.flac"
        ' 
        ' chkAutoSaveoDRinChannelVol
        ' 
        chkAutoSaveoDRinChannelVol.Location = New Point(23, 31)
        chkAutoSaveoDRinChannelVol.Margin = New Padding(3, 2, 3, 2)
        chkAutoSaveoDRinChannelVol.Name = "chkAutoSaveoDRinChannelVol"
        chkAutoSaveoDRinChannelVol.Properties.Caption = "Auto Save DR file when loading files in Channel Volume tool"
        chkAutoSaveoDRinChannelVol.Size = New Size(367, 22)
        chkAutoSaveoDRinChannelVol.TabIndex = 78
        ' 
        ' cboAudioOutputDevices
        ' 
        cboAudioOutputDevices.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        cboAudioOutputDevices.Location = New Point(14, 656)
        cboAudioOutputDevices.Name = "cboAudioOutputDevices"
        cboAudioOutputDevices.Properties.Buttons.AddRange(New XtraEditors.Controls.EditorButton() {New XtraEditors.Controls.EditorButton(XtraEditors.Controls.ButtonPredefines.Combo)})
        cboAudioOutputDevices.Properties.DropDownRows = 8
        cboAudioOutputDevices.Properties.TextEditStyle = XtraEditors.Controls.TextEditStyles.DisableTextEditor
        cboAudioOutputDevices.Size = New Size(269, 28)
        cboAudioOutputDevices.TabIndex = 77
        cboAudioOutputDevices.Visible = False
        ' 
        ' LabelControl4
        ' 
        LabelControl4.Location = New Point(14, 637)
        LabelControl4.Name = "LabelControl4"
        LabelControl4.Size = New Size(148, 13)
        LabelControl4.TabIndex = 77
        LabelControl4.Text = "Channel Player Output Device:"
        LabelControl4.Visible = False
        ' 
        ' GroupControl2
        ' 
        GroupControl2.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl2.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupControl2.AppearanceCaption.Options.UseFont = True
        GroupControl2.Controls.Add(chkAutoSaveoDRinChannelVol)
        GroupControl2.Controls.Add(chkAppendStatsToDR)
        GroupControl2.Location = New Point(14, 544)
        GroupControl2.Name = "GroupControl2"
        GroupControl2.Size = New Size(528, 86)
        GroupControl2.TabIndex = 79
        GroupControl2.Text = "Dynamic Range (DR) options"
        ' 
        ' GroupControl3
        ' 
        GroupControl3.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl3.AppearanceCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        GroupControl3.AppearanceCaption.Options.UseFont = True
        GroupControl3.Controls.Add(meRestrictedWords)
        GroupControl3.Controls.Add(chkExlcudeRestrictedWords)
        GroupControl3.Controls.Add(chkUsePropercaseTags)
        GroupControl3.Controls.Add(chkUseSeparatorSpace)
        GroupControl3.Controls.Add(chkUseLeaving)
        GroupControl3.Controls.Add(chkUseEditValueChanged)
        GroupControl3.Controls.Add(LabelControl8)
        GroupControl3.Controls.Add(LabelControl7)
        GroupControl3.Controls.Add(LabelControl5)
        GroupControl3.Controls.Add(chkUseSeparatorDash)
        GroupControl3.Controls.Add(chkUseSeparatorDot)
        GroupControl3.Controls.Add(chkUseArtistNameInFileNames)
        GroupControl3.Controls.Add(lblFileNameExample)
        GroupControl3.Location = New Point(14, 183)
        GroupControl3.Name = "GroupControl3"
        GroupControl3.Size = New Size(529, 355)
        GroupControl3.TabIndex = 80
        GroupControl3.Text = "Tagging && File Naming Options"
        ' 
        ' meRestrictedWords
        ' 
        meRestrictedWords.EditValue = "a and as at but by for from if in into like near nor of off on onto or so than that to when with"
        meRestrictedWords.Location = New Point(39, 72)
        meRestrictedWords.Name = "meRestrictedWords"
        meRestrictedWords.Properties.Appearance.Font = New Font("Courier New", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        meRestrictedWords.Properties.Appearance.Options.UseFont = True
        meRestrictedWords.Size = New Size(482, 54)
        meRestrictedWords.TabIndex = 90
        ' 
        ' chkExlcudeRestrictedWords
        ' 
        chkExlcudeRestrictedWords.Location = New Point(39, 50)
        chkExlcudeRestrictedWords.Margin = New Padding(3, 2, 3, 2)
        chkExlcudeRestrictedWords.Name = "chkExlcudeRestrictedWords"
        chkExlcudeRestrictedWords.Properties.Caption = "Use Proper Case Word Exceptions (Words listed below will be saved exactly as entered):"
        chkExlcudeRestrictedWords.Size = New Size(476, 22)
        chkExlcudeRestrictedWords.TabIndex = 89
        ' 
        ' chkUsePropercaseTags
        ' 
        chkUsePropercaseTags.Location = New Point(18, 26)
        chkUsePropercaseTags.Margin = New Padding(3, 2, 3, 2)
        chkUsePropercaseTags.Name = "chkUsePropercaseTags"
        chkUsePropercaseTags.Properties.Caption = "Use Proper Case Tags in Tag Editor (First letter of each word Capitilised)"
        chkUsePropercaseTags.Size = New Size(436, 22)
        chkUsePropercaseTags.TabIndex = 88
        ' 
        ' chkUseSeparatorSpace
        ' 
        chkUseSeparatorSpace.Location = New Point(24, 228)
        chkUseSeparatorSpace.Margin = New Padding(3, 2, 3, 2)
        chkUseSeparatorSpace.Name = "chkUseSeparatorSpace"
        chkUseSeparatorSpace.Properties.Caption = "Use Space (  ) Track Number separator"
        chkUseSeparatorSpace.Size = New Size(278, 22)
        chkUseSeparatorSpace.TabIndex = 87
        ' 
        ' chkUseLeaving
        ' 
        chkUseLeaving.Location = New Point(24, 324)
        chkUseLeaving.Margin = New Padding(3, 2, 3, 2)
        chkUseLeaving.Name = "chkUseLeaving"
        chkUseLeaving.Properties.Caption = "On leaving Tag value control (click or tab outside control) - faster with fewer visual updates"
        chkUseLeaving.Size = New Size(497, 22)
        chkUseLeaving.TabIndex = 86
        ' 
        ' chkUseEditValueChanged
        ' 
        chkUseEditValueChanged.Location = New Point(24, 302)
        chkUseEditValueChanged.Margin = New Padding(3, 2, 3, 2)
        chkUseEditValueChanged.Name = "chkUseEditValueChanged"
        chkUseEditValueChanged.Properties.Caption = "On every Tag value change (includes each key press) - slower with more visual updates"
        chkUseEditValueChanged.Size = New Size(497, 22)
        chkUseEditValueChanged.TabIndex = 85
        ' 
        ' LabelControl8
        ' 
        LabelControl8.Appearance.Font = New Font("Tahoma", 8F, FontStyle.Bold)
        LabelControl8.Appearance.Options.UseFont = True
        LabelControl8.Location = New Point(10, 282)
        LabelControl8.Name = "LabelControl8"
        LabelControl8.Size = New Size(208, 13)
        LabelControl8.TabIndex = 84
        LabelControl8.Text = "Tag Editor Control Grid Update Mode:"
        ' 
        ' LabelControl7
        ' 
        LabelControl7.Appearance.Font = New Font("Tahoma", 8F, FontStyle.Bold)
        LabelControl7.Appearance.Options.UseFont = True
        LabelControl7.Location = New Point(12, 138)
        LabelControl7.Name = "LabelControl7"
        LabelControl7.Size = New Size(500, 13)
        LabelControl7.TabIndex = 83
        LabelControl7.Text = "File Naming: (Tag && Rename, Split && Rename Concerts and Extract Audio from MKV tools)"
        ' 
        ' LabelControl5
        ' 
        LabelControl5.Location = New Point(24, 253)
        LabelControl5.Name = "LabelControl5"
        LabelControl5.Size = New Size(93, 13)
        LabelControl5.TabIndex = 80
        LabelControl5.Text = "Example File Name:"
        ' 
        ' chkUseSeparatorDash
        ' 
        chkUseSeparatorDash.Location = New Point(24, 205)
        chkUseSeparatorDash.Margin = New Padding(3, 2, 3, 2)
        chkUseSeparatorDash.Name = "chkUseSeparatorDash"
        chkUseSeparatorDash.Properties.Caption = "Use Dash ( - ) Track Number separator"
        chkUseSeparatorDash.Size = New Size(278, 22)
        chkUseSeparatorDash.TabIndex = 79
        ' 
        ' chkUseSeparatorDot
        ' 
        chkUseSeparatorDot.Location = New Point(24, 182)
        chkUseSeparatorDot.Margin = New Padding(3, 2, 3, 2)
        chkUseSeparatorDot.Name = "chkUseSeparatorDot"
        chkUseSeparatorDot.Properties.Caption = "Use Dot (. ) Track Number separator"
        chkUseSeparatorDot.Size = New Size(319, 22)
        chkUseSeparatorDot.TabIndex = 78
        ' 
        ' chkOptInToBetaReleases
        ' 
        chkOptInToBetaReleases.Location = New Point(38, 26)
        chkOptInToBetaReleases.Margin = New Padding(3, 2, 3, 2)
        chkOptInToBetaReleases.Name = "chkOptInToBetaReleases"
        chkOptInToBetaReleases.Properties.Caption = "Opt in to Beta Release notifications in MMH ( Official releases only if unchecked)"
        chkOptInToBetaReleases.Size = New Size(468, 22)
        chkOptInToBetaReleases.TabIndex = 81
        ' 
        ' LabelControl6
        ' 
        LabelControl6.Appearance.Font = New Font("Tahoma", 8F, FontStyle.Bold)
        LabelControl6.Appearance.Options.UseFont = True
        LabelControl6.Location = New Point(26, 8)
        LabelControl6.Name = "LabelControl6"
        LabelControl6.Size = New Size(148, 13)
        LabelControl6.TabIndex = 82
        LabelControl6.Text = "MMH Update Notifications:"
        ' 
        ' frmAppPreferences
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(558, 680)
        ControlBox = False
        Controls.Add(LabelControl6)
        Controls.Add(chkOptInToBetaReleases)
        Controls.Add(GroupControl3)
        Controls.Add(GroupControl2)
        Controls.Add(LabelControl4)
        Controls.Add(cboAudioOutputDevices)
        Controls.Add(GroupControl1)
        Controls.Add(btnCancel)
        Controls.Add(btnSave)
        FormBorderStyle = FormBorderStyle.FixedDialog
        IconOptions.Icon = CType(resources.GetObject("frmAppPreferences.IconOptions.Icon"), Icon)
        MaximumSize = New Size(560, 714)
        MinimumSize = New Size(560, 692)
        Name = "frmAppPreferences"
        StartPosition = FormStartPosition.CenterParent
        Text = "Applicaton Preferences"
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        GroupControl1.PerformLayout()
        CType(RadioGroup1.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboSkins.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkAppendStatsToDR.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseArtistNameInFileNames.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkAutoSaveoDRinChannelVol.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(cboAudioOutputDevices.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl2, ComponentModel.ISupportInitialize).EndInit()
        GroupControl2.ResumeLayout(False)
        CType(GroupControl3, ComponentModel.ISupportInitialize).EndInit()
        GroupControl3.ResumeLayout(False)
        GroupControl3.PerformLayout()
        CType(meRestrictedWords.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkExlcudeRestrictedWords.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUsePropercaseTags.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseSeparatorSpace.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseLeaving.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseEditValueChanged.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseSeparatorDash.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkUseSeparatorDot.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(chkOptInToBetaReleases.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnCancel As XtraEditors.SimpleButton
    Friend WithEvents btnSave As XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As XtraEditors.GroupControl
    Friend WithEvents cboSkins As XtraEditors.ComboBoxEdit
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents RadioGroup1 As XtraEditors.RadioGroup
    Friend WithEvents LabelControl2 As XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As XtraEditors.LabelControl
    Friend WithEvents chkAppendStatsToDR As XtraEditors.CheckEdit
    Friend WithEvents chkUseArtistNameInFileNames As XtraEditors.CheckEdit
    Friend WithEvents lblFileNameExample As XtraEditors.LabelControl
    Friend WithEvents chkAutoSaveoDRinChannelVol As XtraEditors.CheckEdit
    Friend WithEvents cboAudioOutputDevices As XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl4 As XtraEditors.LabelControl
    Friend WithEvents GroupControl2 As XtraEditors.GroupControl
    Friend WithEvents GroupControl3 As XtraEditors.GroupControl
    Friend WithEvents chkUseSeparatorDash As XtraEditors.CheckEdit
    Friend WithEvents chkUseSeparatorDot As XtraEditors.CheckEdit
    Friend WithEvents LabelControl5 As XtraEditors.LabelControl
    Friend WithEvents chkOptInToBetaReleases As XtraEditors.CheckEdit
    Friend WithEvents LabelControl7 As XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As XtraEditors.LabelControl
    Friend WithEvents chkUseEditValueChanged As XtraEditors.CheckEdit
    Friend WithEvents LabelControl8 As XtraEditors.LabelControl
    Friend WithEvents chkUseLeaving As XtraEditors.CheckEdit
    Friend WithEvents chkUseSeparatorSpace As XtraEditors.CheckEdit
    Friend WithEvents chkUsePropercaseTags As XtraEditors.CheckEdit
    Friend WithEvents chkExlcudeRestrictedWords As XtraEditors.CheckEdit
    Friend WithEvents meRestrictedWords As XtraEditors.MemoEdit
End Class
