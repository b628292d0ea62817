' Declares the Atmos encoding form's controls and its private working state, and releases the
' form's component container on disposal. Every control field is declared WithEvents, so methods
' of this partial class can attach to its events with Handles clauses. The non-control fields
' start as Nothing or zero and keep their values for the life of the form instance.
Imports DevExpress.XtraDialogs
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports KnownFolders
Imports PriraVan.Messages
Imports PriraVan.EVDETRADolbyEncoderAPI.EncodeJob
Imports PriraVan.EVDETRADolbyEncoderAPI.Xml
Imports System.ComponentModel
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents cboChannelLayouts As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblSourceType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCreate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnConvertMLPFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cboFrameRate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents chkUseDolbyDEE As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblOutputTypes As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkOutputMP4 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkOutputM4A As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkOutputMKV As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboOutputFolder As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblOutputFolder As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDRC As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblDialnorm As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboDialNorm As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cboDRC As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblFormat As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblBitrate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboBitRate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblPrependSilence As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinPrepend As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblPrependUnit As DevExpress.XtraEditors.LabelControl
    Friend WithEvents tsOptimiseBiteRate As DevExpress.XtraEditors.ToggleSwitch
    Friend WithEvents blOptimiseBitRate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spinNoOfProcesses As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl

    ''' <summary>
    ''' A class-level Dim is Private and stays Nothing until code assigns an instance, so any use
    ''' before assignment raises a NullReferenceException.
    ''' </summary>
    Dim ConfigManager As IsolatedStorage.ConfigurationManager

    ''' <summary>
    ''' Like the other Dim fields, this table is Nothing when the form is constructed and has to be
    ''' created before rows or columns can be added.
    ''' </summary>
    Dim mdtFiles As Data.DataTable

    ''' <summary>
    ''' An Integer field starts at 0, so a process count of zero is what code sees if nothing has
    ''' set it.
    ''' </summary>
    Dim _NoOfProcesses As Integer ' the other settings fields are declared in frmAtmosEncode.Startup.vb

    ''' <summary>
    ''' The field names and types cross over: _drmEncoderJobQueue holds a frmEncoderQueue, while
    ''' _frmEncoderJobQueue below holds a frmProcessQueue, so check the declared type rather than
    ''' the name when changing either.
    ''' </summary>
    Private _drmEncoderJobQueue As frmEncoderQueue
    Private _frmEncoderJobQueue As frmProcessQueue
    ''' <summary>
    ''' A Double field defaults to 0.0, so dividing or multiplying by it before it is set gives
    ''' zero, infinity or NaN rather than an unscaled value.
    ''' </summary>
    Dim TextScaleFactor As Double

    ''' <summary>
    ''' A GridHitInfo records which element of a grid view lies under a given point; this field is
    ''' Nothing until one is stored.
    ''' </summary>
    Private downHitInfo As GridHitInfo

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only when disposing is True, meaning Dispose was
        ' called from code rather than from a finalizer, and only if the container was actually
        ' created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the XtraForm still frees its own resources even
        ' when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub
End Class
