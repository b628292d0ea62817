<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XtraReportMovies
    Inherits DevExpress.XtraReports.UI.XtraReport

    'XtraReport overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Report Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TopMargin = New DevExpress.XtraReports.UI.TopMarginBand()
        Me.BottomMargin = New DevExpress.XtraReports.UI.BottomMarginBand()
        Me.Detail = New DevExpress.XtraReports.UI.DetailBand()
        Me.XrLabelTitle = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelGenre = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelDirected = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelRuntime = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelVideo = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelAudio = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelCast = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelPlot = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelFolder = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelMedia = New DevExpress.XtraReports.UI.XRLabel()
        Me.XrLabelMediaSize = New DevExpress.XtraReports.UI.XRLabel()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'TopMargin
        '
        Me.TopMargin.HeightF = 22.91667!
        Me.TopMargin.Name = "TopMargin"
        '
        'BottomMargin
        '
        Me.BottomMargin.HeightF = 26.58351!
        Me.BottomMargin.Name = "BottomMargin"
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {Me.XrLabelTitle, Me.XrLabelGenre, Me.XrLabelDirected, Me.XrLabelRuntime, Me.XrLabelVideo, Me.XrLabelAudio, Me.XrLabelCast, Me.XrLabelPlot, Me.XrLabelFolder, Me.XrLabelMedia, Me.XrLabelMediaSize})
        Me.Detail.HeightF = 220.0!
        Me.Detail.Name = "Detail"
        '
        'XrLabelTitle
        '
        Me.XrLabelTitle.BackColor = System.Drawing.Color.Gainsboro
        Me.XrLabelTitle.Font = New DevExpress.Drawing.DXFont("Consolas", 12.0!, DevExpress.Drawing.DXFontStyle.Bold)
        Me.XrLabelTitle.LocationFloat = New DevExpress.Utils.PointFloat(0.0!, 0.0!)
        Me.XrLabelTitle.Multiline = True
        Me.XrLabelTitle.Name = "XrLabelTitle"
        Me.XrLabelTitle.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelTitle.SizeF = New System.Drawing.SizeF(673.0!, 20.0!)
        Me.XrLabelTitle.StylePriority.UseFont = False
        '
        'XrLabelGenre
        '
        Me.XrLabelGenre.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Genre]")})
        Me.XrLabelGenre.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelGenre.LocationFloat = New DevExpress.Utils.PointFloat(10.0!, 26.0!)
        Me.XrLabelGenre.Multiline = True
        Me.XrLabelGenre.Name = "XrLabelGenre"
        Me.XrLabelGenre.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelGenre.SizeF = New System.Drawing.SizeF(300.0!, 23.0!)
        Me.XrLabelGenre.StylePriority.UseFont = False
        '
        'XrLabelDirected
        '
        Me.XrLabelDirected.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Directed]")})
        Me.XrLabelDirected.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelDirected.LocationFloat = New DevExpress.Utils.PointFloat(320.0!, 26.0!)
        Me.XrLabelDirected.Multiline = True
        Me.XrLabelDirected.Name = "XrLabelDirected"
        Me.XrLabelDirected.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelDirected.SizeF = New System.Drawing.SizeF(280.0!, 23.0!)
        Me.XrLabelDirected.StylePriority.UseFont = False
        '
        'XrLabelRuntime
        '
        Me.XrLabelRuntime.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Runtime]")})
        Me.XrLabelRuntime.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelRuntime.LocationFloat = New DevExpress.Utils.PointFloat(608.0!, 26.0!)
        Me.XrLabelRuntime.Multiline = True
        Me.XrLabelRuntime.Name = "XrLabelRuntime"
        Me.XrLabelRuntime.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelRuntime.SizeF = New System.Drawing.SizeF(64.0!, 23.0!)
        Me.XrLabelRuntime.StylePriority.UseFont = False
        '
        'XrLabelVideo
        '
        Me.XrLabelVideo.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Video]")})
        Me.XrLabelVideo.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelVideo.LocationFloat = New DevExpress.Utils.PointFloat(10.0!, 52.0!)
        Me.XrLabelVideo.Multiline = True
        Me.XrLabelVideo.Name = "XrLabelVideo"
        Me.XrLabelVideo.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelVideo.SizeF = New System.Drawing.SizeF(310.0!, 23.0!)
        Me.XrLabelVideo.StylePriority.UseFont = False
        '
        'XrLabelAudio
        '
        Me.XrLabelAudio.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Audio]")})
        Me.XrLabelAudio.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelAudio.LocationFloat = New DevExpress.Utils.PointFloat(320.0!, 52.0!)
        Me.XrLabelAudio.Multiline = True
        Me.XrLabelAudio.Name = "XrLabelAudio"
        Me.XrLabelAudio.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelAudio.SizeF = New System.Drawing.SizeF(352.0!, 23.0!)
        Me.XrLabelAudio.StylePriority.UseFont = False
        '
        'XrLabelCast
        '
        Me.XrLabelCast.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Cast]")})
        Me.XrLabelCast.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelCast.LocationFloat = New DevExpress.Utils.PointFloat(10.0!, 78.0!)
        Me.XrLabelCast.Multiline = True
        Me.XrLabelCast.Name = "XrLabelCast"
        Me.XrLabelCast.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelCast.SizeF = New System.Drawing.SizeF(663.0!, 23.0!)
        Me.XrLabelCast.StylePriority.UseFont = False
        '
        'XrLabelPlot
        '
        Me.XrLabelPlot.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Plot]")})
        Me.XrLabelPlot.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelPlot.LocationFloat = New DevExpress.Utils.PointFloat(10.0!, 104.0!)
        Me.XrLabelPlot.Multiline = True
        Me.XrLabelPlot.Name = "XrLabelPlot"
        Me.XrLabelPlot.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelPlot.SizeF = New System.Drawing.SizeF(663.0!, 60.0!)
        Me.XrLabelPlot.StylePriority.UseFont = False
        '
        'XrLabelFolder
        '
        Me.XrLabelFolder.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Folder]")})
        Me.XrLabelFolder.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelFolder.LocationFloat = New DevExpress.Utils.PointFloat(10.0!, 168.0!)
        Me.XrLabelFolder.Multiline = True
        Me.XrLabelFolder.Name = "XrLabelFolder"
        Me.XrLabelFolder.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelFolder.SizeF = New System.Drawing.SizeF(663.0!, 23.0!)
        Me.XrLabelFolder.StylePriority.UseFont = False
        '
        'XrLabelMedia
        '
        Me.XrLabelMedia.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[Media]")})
        Me.XrLabelMedia.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelMedia.LocationFloat = New DevExpress.Utils.PointFloat(6.0!, 194.0!)
        Me.XrLabelMedia.Multiline = True
        Me.XrLabelMedia.Name = "XrLabelMedia"
        Me.XrLabelMedia.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelMedia.SizeF = New System.Drawing.SizeF(64.0!, 23.0!)
        Me.XrLabelMedia.StylePriority.UseFont = False
        '
        'XrLabelMediaSize
        '
        Me.XrLabelMediaSize.ExpressionBindings.AddRange(New DevExpress.XtraReports.UI.ExpressionBinding() {New DevExpress.XtraReports.UI.ExpressionBinding("BeforePrint", "Text", "[MediaSize]")})
        Me.XrLabelMediaSize.Font = New DevExpress.Drawing.DXFont("Consolas", 9.0!)
        Me.XrLabelMediaSize.LocationFloat = New DevExpress.Utils.PointFloat(76.0!, 194.0!)
        Me.XrLabelMediaSize.Multiline = True
        Me.XrLabelMediaSize.Name = "XrLabelMediaSize"
        Me.XrLabelMediaSize.Padding = New DevExpress.XtraPrinting.PaddingInfo(2, 2, 0, 0, 100.0!)
        Me.XrLabelMediaSize.SizeF = New System.Drawing.SizeF(64.0!, 23.0!)
        Me.XrLabelMediaSize.StylePriority.UseFont = False
        '
        'XtraReportMovies
        '
        Me.Bands.AddRange(New DevExpress.XtraReports.UI.Band() {Me.TopMargin, Me.BottomMargin, Me.Detail})
        Me.DataMember = "Movies"
        Me.Font = New DevExpress.Drawing.DXFont("Arial", 9.75!)
        Me.Margins = New DevExpress.Drawing.DXMargins(20.0!, 23.0!, 22.91667!, 26.58351!)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    Private WithEvents TopMargin As DevExpress.XtraReports.UI.TopMarginBand
    Private WithEvents BottomMargin As DevExpress.XtraReports.UI.BottomMarginBand
    Private WithEvents Detail As DevExpress.XtraReports.UI.DetailBand
    Private WithEvents XrLabelTitle As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelGenre As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelDirected As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelRuntime As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelVideo As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelAudio As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelCast As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelPlot As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelFolder As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelMedia As DevExpress.XtraReports.UI.XRLabel
    Private WithEvents XrLabelMediaSize As DevExpress.XtraReports.UI.XRLabel
End Class
