' Declares the controls and private state of a DevExpress form: a toolbar with its dock controls,
' a folder browser dialog, a grid with its view, progress bars, an update button and a set of
' check editors, plus fields for a data table, a directory list and a folder processor. Dispose
' releases the designer's component container before the base form tears itself down.
Imports System.IO
Imports MMHDatabase
Imports VelsaVo


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents barBtnPreferences As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' These four controls are the top, bottom, left and right edges of the form where toolbars can
    ''' dock.
    ''' </summary>
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents XtraFolderBrowserDialog1 As DevExpress.XtraEditors.XtraFolderBrowserDialog
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents chkRemoveReplayGain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnUpdate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkAnalyzeReplayGain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkGetExistingReplayGain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnAnalyzeAlbumArt As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnAnalyzeReplyGain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents rbtnAnalyzeDiscArt As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnMusicBrainzIDs As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnCheckSilentChannels As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCreateNewDRFiles As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rbtnGetDynamicRange As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkExractEmbeddedArt As DevExpress.XtraEditors.CheckEdit

    Private mdtSources As DataTable
    Private mListOfReplayGainFileInfo As List(Of ReplayGainFileInfo)
    Private ConfigManager As IsolatedStorage.ConfigurationManager



    Private mLastFolderSelected As String


    ' Create the event.
    Public Event AddNewRow As AddNewRowEventHandler
    Private _ListOfDirectoriesToProcess As List(Of DirectoryInfo)
    Private _AlbumArtFolderProcessor As clsAlbumArtFolderProcessor

    Private TextScaleFactor As Double

    ''' <summary>
    ''' Declared with Dim at class level, so it is a private field like the declarations around it.
    ''' </summary>
    Dim mCurrentGridrow As DataRow
    Private inplaceEditor As DevExpress.XtraEditors.BaseEdit

    ''' <summary>
    ''' This attribute makes the debugger step over Dispose rather than into it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the container
        ' throws.
        Try
            ' When disposing is False, only the base class cleans up, and the Nothing check covers
            ' a form that has no container assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
