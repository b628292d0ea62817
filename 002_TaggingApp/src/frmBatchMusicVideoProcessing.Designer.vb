<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchMusicVideoProcessing
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.txtStartFolder = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.chkCreateNFOs = New DevExpress.XtraEditors.CheckEdit()
        Me.chkTagSupportedFiles = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCreateCUEs = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCUECheckOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCUEOnlyChaptered = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCreateM3Us = New DevExpress.XtraEditors.CheckEdit()
        Me.chkIncludeDuration = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCreateJRiverXML = New DevExpress.XtraEditors.CheckEdit()
        Me.chkScrapeFolders = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAutoScrape = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAutoScrapeOnlyNew = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAutoSave = New DevExpress.XtraEditors.CheckEdit()
        Me.chkShowDialogIfDataMissing = New DevExpress.XtraEditors.CheckEdit()
        Me.btnStart = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.ListBoxLog = New DevExpress.XtraEditors.ListBoxControl()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        CType(Me.txtStartFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateNFOs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTagSupportedFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateCUEs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCUECheckOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCUEOnlyChaptered.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateM3Us.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkIncludeDuration.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCreateJRiverXML.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkScrapeFolders.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAutoScrape.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAutoScrapeOnlyNew.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAutoSave.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowDialogIfDataMissing.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListBoxLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(12, 16)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(62, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Start folder:"
        '
        'txtStartFolder
        '
        Me.txtStartFolder.Location = New System.Drawing.Point(80, 13)
        Me.txtStartFolder.Name = "txtStartFolder"
        Me.txtStartFolder.Size = New System.Drawing.Size(450, 20)
        Me.txtStartFolder.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(536, 11)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        '
        'chkCreateNFOs
        '
        Me.chkCreateNFOs.Location = New System.Drawing.Point(12, 44)
        Me.chkCreateNFOs.Name = "chkCreateNFOs"
        Me.chkCreateNFOs.Properties.Caption = "Create Kodi NFO files for each concert folder"
        Me.chkCreateNFOs.Size = New System.Drawing.Size(400, 20)
        Me.chkCreateNFOs.TabIndex = 3
        '
        'chkTagSupportedFiles
        '
        Me.chkTagSupportedFiles.Location = New System.Drawing.Point(12, 68)
        Me.chkTagSupportedFiles.Name = "chkTagSupportedFiles"
        Me.chkTagSupportedFiles.Properties.Caption = "   ...and tag the supported video files"
        Me.chkTagSupportedFiles.Size = New System.Drawing.Size(400, 20)
        Me.chkTagSupportedFiles.TabIndex = 4
        '
        'chkCreateCUEs
        '
        Me.chkCreateCUEs.Location = New System.Drawing.Point(12, 92)
        Me.chkCreateCUEs.Name = "chkCreateCUEs"
        Me.chkCreateCUEs.Properties.Caption = "Create CUE files from the chapters of each concert"
        Me.chkCreateCUEs.Size = New System.Drawing.Size(400, 20)
        Me.chkCreateCUEs.TabIndex = 5
        '
        'chkCUECheckOnly
        '
        Me.chkCUECheckOnly.Location = New System.Drawing.Point(12, 116)
        Me.chkCUECheckOnly.Name = "chkCUECheckOnly"
        Me.chkCUECheckOnly.Properties.Caption = "   ...only check that the chapters have titles"
        Me.chkCUECheckOnly.Size = New System.Drawing.Size(400, 20)
        Me.chkCUECheckOnly.TabIndex = 6
        '
        'chkCUEOnlyChaptered
        '
        Me.chkCUEOnlyChaptered.Location = New System.Drawing.Point(12, 140)
        Me.chkCUEOnlyChaptered.Name = "chkCUEOnlyChaptered"
        Me.chkCUEOnlyChaptered.Properties.Caption = "   ...only for files with more than one chapter"
        Me.chkCUEOnlyChaptered.Size = New System.Drawing.Size(400, 20)
        Me.chkCUEOnlyChaptered.TabIndex = 7
        '
        'chkCreateM3Us
        '
        Me.chkCreateM3Us.Location = New System.Drawing.Point(12, 164)
        Me.chkCreateM3Us.Name = "chkCreateM3Us"
        Me.chkCreateM3Us.Properties.Caption = "Create M3U playlists for each music video folder"
        Me.chkCreateM3Us.Size = New System.Drawing.Size(400, 20)
        Me.chkCreateM3Us.TabIndex = 8
        '
        'chkIncludeDuration
        '
        Me.chkIncludeDuration.Location = New System.Drawing.Point(12, 188)
        Me.chkIncludeDuration.Name = "chkIncludeDuration"
        Me.chkIncludeDuration.Properties.Caption = "   ...with the video durations"
        Me.chkIncludeDuration.Size = New System.Drawing.Size(400, 20)
        Me.chkIncludeDuration.TabIndex = 9
        '
        'chkCreateJRiverXML
        '
        Me.chkCreateJRiverXML.Location = New System.Drawing.Point(12, 212)
        Me.chkCreateJRiverXML.Name = "chkCreateJRiverXML"
        Me.chkCreateJRiverXML.Properties.Caption = "Create JRiver XML sidecar files"
        Me.chkCreateJRiverXML.Size = New System.Drawing.Size(400, 20)
        Me.chkCreateJRiverXML.TabIndex = 10
        '
        'chkScrapeFolders
        '
        Me.chkScrapeFolders.Location = New System.Drawing.Point(12, 236)
        Me.chkScrapeFolders.Name = "chkScrapeFolders"
        Me.chkScrapeFolders.Properties.Caption = "Scrape each concert folder (TMDb)"
        Me.chkScrapeFolders.Size = New System.Drawing.Size(400, 20)
        Me.chkScrapeFolders.TabIndex = 11
        '
        'chkAutoScrape
        '
        Me.chkAutoScrape.Location = New System.Drawing.Point(12, 260)
        Me.chkAutoScrape.Name = "chkAutoScrape"
        Me.chkAutoScrape.Properties.Caption = "   ...automatically take the first match"
        Me.chkAutoScrape.Size = New System.Drawing.Size(400, 20)
        Me.chkAutoScrape.TabIndex = 12
        '
        'chkAutoScrapeOnlyNew
        '
        Me.chkAutoScrapeOnlyNew.Location = New System.Drawing.Point(12, 284)
        Me.chkAutoScrapeOnlyNew.Name = "chkAutoScrapeOnlyNew"
        Me.chkAutoScrapeOnlyNew.Properties.Caption = "   ...only folders without a Concert.nfo"
        Me.chkAutoScrapeOnlyNew.Size = New System.Drawing.Size(400, 20)
        Me.chkAutoScrapeOnlyNew.TabIndex = 13
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Location = New System.Drawing.Point(12, 308)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Properties.Caption = "   ...and save without asking"
        Me.chkAutoSave.Size = New System.Drawing.Size(400, 20)
        Me.chkAutoSave.TabIndex = 14
        '
        'chkShowDialogIfDataMissing
        '
        Me.chkShowDialogIfDataMissing.Location = New System.Drawing.Point(12, 332)
        Me.chkShowDialogIfDataMissing.Name = "chkShowDialogIfDataMissing"
        Me.chkShowDialogIfDataMissing.Properties.Caption = "Ask when artist or concert name is missing"
        Me.chkShowDialogIfDataMissing.Size = New System.Drawing.Size(400, 20)
        Me.chkShowDialogIfDataMissing.TabIndex = 15
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(12, 362)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(100, 23)
        Me.btnStart.TabIndex = 20
        Me.btnStart.Text = "Start"
        '
        'btnCancel
        '
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(118, 362)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "Cancel"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(536, 362)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 22
        Me.btnClose.Text = "Close"
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 394)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(600, 13)
        Me.lblInfo.TabIndex = 23
        Me.lblInfo.Text = "Ready"
        '
        'ListBoxLog
        '
        Me.ListBoxLog.Location = New System.Drawing.Point(12, 414)
        Me.ListBoxLog.Name = "ListBoxLog"
        Me.ListBoxLog.Size = New System.Drawing.Size(599, 160)
        Me.ListBoxLog.TabIndex = 24
        '
        'frmBatchMusicVideoProcessing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 586)
        Me.Controls.Add(Me.ListBoxLog)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.chkShowDialogIfDataMissing)
        Me.Controls.Add(Me.chkAutoSave)
        Me.Controls.Add(Me.chkAutoScrapeOnlyNew)
        Me.Controls.Add(Me.chkAutoScrape)
        Me.Controls.Add(Me.chkScrapeFolders)
        Me.Controls.Add(Me.chkCreateJRiverXML)
        Me.Controls.Add(Me.chkIncludeDuration)
        Me.Controls.Add(Me.chkCreateM3Us)
        Me.Controls.Add(Me.chkCUEOnlyChaptered)
        Me.Controls.Add(Me.chkCUECheckOnly)
        Me.Controls.Add(Me.chkCreateCUEs)
        Me.Controls.Add(Me.chkTagSupportedFiles)
        Me.Controls.Add(Me.chkCreateNFOs)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtStartFolder)
        Me.Controls.Add(Me.LabelControl1)
        Me.Name = "frmBatchMusicVideoProcessing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Batch Creation Tools"
        CType(Me.txtStartFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateNFOs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTagSupportedFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateCUEs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCUECheckOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCUEOnlyChaptered.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateM3Us.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkIncludeDuration.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCreateJRiverXML.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkScrapeFolders.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAutoScrape.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAutoScrapeOnlyNew.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAutoSave.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowDialogIfDataMissing.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListBoxLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtStartFolder As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkCreateNFOs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkTagSupportedFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCreateCUEs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCUECheckOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCUEOnlyChaptered As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCreateM3Us As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkIncludeDuration As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCreateJRiverXML As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkScrapeFolders As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAutoScrape As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAutoScrapeOnlyNew As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAutoSave As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkShowDialogIfDataMissing As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListBoxLog As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
End Class
