' Declares the designer-generated half of the form: its editor controls, the fields that hold
' form-level state such as a dictionary of MatroskaFile objects keyed by integer, and a Dispose
' override that releases designer components before the base form cleans up.
Imports DevExpress.XtraEditors
Imports VelsaVo
Imports TaggingApp.IsolatedStorage

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnReplayGain As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl

    Private ConfigManager As ConfigurationManager

    Dim _MatroskaFilesList As Dictionary(Of Integer, MatroskaFile)
    Dim _LastMatroskaFileID As Integer
    Dim mLastFolder As String
    Dim _LastFolderSelected As String

    Private mMaxNoOfThreads As Integer

    Private mdtFiles As DataTable
    Private CurrentRelease As clsMusicBrainzRelease

    Private TextScaleFactor As Double
    Private CurrentConvertTime As TimeSpan
    Private LastConvertTime As TimeSpan

    Private downHitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
    Dim IsShortCut As Boolean

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base XtraForm Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, where disposing is True,
            ' and is skipped when components was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
