<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmRemixAudio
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

    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnConvert As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnStop As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkAddSilentChannelToQuad As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnAddSubFolderFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents chkRemoveSilentCentreChannel As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemoveCentreAndSubChannels As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents XtraAddFilesDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents chkRemix7pt1To5pt1 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboOutputFiles As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelProgress As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkInvertChannelPhase As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkComboChannels As DevExpress.XtraEditors.CheckedComboBoxEdit
    Friend WithEvents chkAddSilentCandLFEtoQuad As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnConvertToMLP As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkAddSilentCto5chFile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAddSilentLFEto5chFile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ChkRemixUserDefined As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkExpertMode As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRefreshSilentChannels As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemixSpecial As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cboResampleRate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblResample As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cboCompression As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblCompression As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkConvertDTSFLACtoPCMFLAC As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemixPenteo As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMoveQuadRears As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SpinEditProcessors As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkQuadBackToSLSR As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRemixMCHtoStereo As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblResampleTo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ceResampleBits As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ceReampleRate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkUseEAC3 As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chk5pt1BackToSLSR As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chk5pt1SidesToBLBR As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkQuadSidesToBLBR As DevExpress.XtraEditors.CheckEdit

    Private mSupportedTaggingFileMediaTypes As String = "*.flac *.dsf *.mp3 *.aac *.ape *.wav *.wavpack *.mp4 *.m4a *.wma"
    Private mSupportedTaggingFileMediaTypesALL As String = "*.flac *.dsf *.mp3 *.aac *.ape *.wav *.wavpack *.mp4 *.m4a *.wma"
    Private mSupportedTaggingFileMediaTypesNODSF As String = "*.flac *.mp3 *.aac *.ape *.wav *.wavpack *.mp4 *.m4a *.wma"
    Private mStopProcessing As Boolean
    Public Event UpdateGridWithNewRecord As UpdateGridWithNewRecordEventHandler
    Public Event UpdateLabel1 As UpdateLabel1EventHandler
    Private _PreserveFileModifiedTimeStamps As Boolean
    Private mdtSources As System.Data.DataTable
    Public _ConversionListBeingProcessed As Boolean
    Private ConfigManager As Global.TaggingApp.IsolatedStorage.ConfigurationManager
    Private _LastFolderSelected As String
    Private _UseParallelConversion As Boolean
    Private _MaxConversionTasks As Integer
    Private _MaxOverSamplingTasks As Integer
    Private _OutputFileLocation As String
    Private _OutputSamplingingRate As String
    Private _OutputSamplingingBits As String
    Private downHitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
End Class
