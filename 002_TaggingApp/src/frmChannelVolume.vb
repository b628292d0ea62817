' Designer half of a DevExpress form whose controls set limiter and normalisation targets: two
' check boxes, two spin editors, a calculate button and a bar manager with one bar and four dock
' controls. Dispose releases the designer's component container before disposing the base form.
' Private fields hold a configuration manager and five decimal targets.
Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmChannelVolume
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose; when disposing is False, or the
            ' container is Nothing, this step is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is still disposed if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkLimiterOptionUseAve As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkLimiterOptionUseMin As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents spinLimiterTarget As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents btnCalcNormalisation As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblNormTarget As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinNormaliseTarget As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl

#Region " Private Members "

    Private ConfigManager As IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' There are four channel targets (front, centre, LFE, side) and a separate normalisation
    ''' target, all held as Decimal.
    ''' </summary>
    Private _FrontTarget As Decimal
    Private _CentreTarget As Decimal
    Private _LFETarget As Decimal
    Private _SideTarget As Decimal
    Private _NormTarget As Decimal

#End Region

End Class
