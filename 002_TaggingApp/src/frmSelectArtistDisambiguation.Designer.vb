<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectArtistDisambiguation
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
        Dim TableColumnDefinition3 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition4 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition7 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim TableColumnDefinition8 As DevExpress.XtraEditors.TableLayout.TableColumnDefinition = New DevExpress.XtraEditors.TableLayout.TableColumnDefinition()
        Dim ItemTemplateBase3 As DevExpress.XtraEditors.TableLayout.ItemTemplateBase = New DevExpress.XtraEditors.TableLayout.ItemTemplateBase()
        Dim TemplatedItemElement3 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement4 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TemplatedItemElement5 As DevExpress.XtraEditors.TableLayout.TemplatedItemElement = New DevExpress.XtraEditors.TableLayout.TemplatedItemElement()
        Dim TableRowDefinition3 As DevExpress.XtraEditors.TableLayout.TableRowDefinition = New DevExpress.XtraEditors.TableLayout.TableRowDefinition()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmSelectArtistDisambiguation))
        Me.btnSelect = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.lbxArtists = New DevExpress.XtraEditors.ListBoxControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.lbxArtists, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnSelect
        ' 
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSelect.Location = New Point(341, 170)
        btnSelect.Name = "btnSelect"
        btnSelect.Size = New Size(75, 23)
        btnSelect.TabIndex = 6
        btnSelect.Text = "Select"
        ' 
        ' btnCancel
        ' 
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnCancel.Location = New Point(422, 170)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(75, 23)
        btnCancel.TabIndex = 5
        btnCancel.Text = "Cancel"
        ' 
        ' lbxArtists
        ' 
        lbxArtists.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lbxArtists.Appearance.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lbxArtists.Appearance.Options.UseFont = True
        lbxArtists.Cursor = Cursors.Default
        lbxArtists.ItemAutoHeight = True
        lbxArtists.ItemHeight = 30
        lbxArtists.Location = New Point(12, 20)
        lbxArtists.Name = "lbxArtists"
        lbxArtists.Size = New Size(485, 144)
        lbxArtists.TabIndex = 44
        TableColumnDefinition3.Length.Value = CDbl(0)
        TableColumnDefinition4.Length.Value = CDbl(224)
        TableColumnDefinition7.Length.Value = CDbl(219)
        TableColumnDefinition8.Length.Value = CDbl(38)
        ItemTemplateBase3.Columns.Add(TableColumnDefinition3)
        ItemTemplateBase3.Columns.Add(TableColumnDefinition4)
        ItemTemplateBase3.Columns.Add(TableColumnDefinition7)
        ItemTemplateBase3.Columns.Add(TableColumnDefinition8)
        TemplatedItemElement3.Appearance.Normal.Font = New Font("Consolas", 8.25F)
        TemplatedItemElement3.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement3.ColumnIndex = 1
        TemplatedItemElement3.FieldName = "ArtistName"
        TemplatedItemElement3.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement3.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement3.Text = "ArtistName"
        TemplatedItemElement3.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement4.Appearance.Normal.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TemplatedItemElement4.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement4.ColumnIndex = 3
        TemplatedItemElement4.FieldName = "Country"
        TemplatedItemElement4.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement4.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement4.Text = "Country"
        TemplatedItemElement4.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        TemplatedItemElement5.Appearance.Normal.Font = New Font("Consolas", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TemplatedItemElement5.Appearance.Normal.Options.UseFont = True
        TemplatedItemElement5.ColumnIndex = 2
        TemplatedItemElement5.FieldName = "Disambiguation"
        TemplatedItemElement5.ImageOptions.ImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        TemplatedItemElement5.ImageOptions.ImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TemplatedItemElement5.Text = "Disambiguation"
        TemplatedItemElement5.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleLeft
        ItemTemplateBase3.Elements.Add(TemplatedItemElement3)
        ItemTemplateBase3.Elements.Add(TemplatedItemElement4)
        ItemTemplateBase3.Elements.Add(TemplatedItemElement5)
        ItemTemplateBase3.Name = "Track"
        TableRowDefinition3.AutoHeight = True
        TableRowDefinition3.Length.Value = CDbl(300)
        ItemTemplateBase3.Rows.Add(TableRowDefinition3)
        lbxArtists.Templates.Add(ItemTemplateBase3)
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        LabelControl1.Appearance.Font = New Font("Tahoma", 8.25F, FontStyle.Italic)
        LabelControl1.Appearance.Options.UseFont = True
        LabelControl1.Location = New Point(201, 1)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(105, 13)
        LabelControl1.TabIndex = 45
        LabelControl1.Text = "Double-Click to Select"
        ' 
        ' frmSelectArtistDisambiguation
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(507, 205)
        ControlBox = False
        Controls.Add(LabelControl1)
        Controls.Add(lbxArtists)
        Controls.Add(btnSelect)
        Controls.Add(btnCancel)
        FormBorderStyle = FormBorderStyle.FixedSingle
        IconOptions.Icon = CType(resources.GetObject("frmSelectArtistDisambiguation.IconOptions.Icon"), Icon)
        Name = "frmSelectArtistDisambiguation"
        StartPosition = FormStartPosition.CenterParent
        Text = "Select Artist"
        CType(Me.lbxArtists, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnSelect As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbxArtists As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
