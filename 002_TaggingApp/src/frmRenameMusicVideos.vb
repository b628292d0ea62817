' Declares the designer-side part of a DevExpress form: the grid view, picture box, buttons,
' panels, check box and bar items it handles events for, plus state kept across handlers. That
' state includes a dictionary of Matroska files keyed by integer, a data table, a list of audio
' streams and the last grid hit. On disposal, the designer component container is released before
' the base form cleans up.
Option Explicit On
Imports System.IO
Imports System.ComponentModel
Imports System.IO.Pipes
Imports TagLib

Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Data.SqlTypes
Imports TaggingApp.clsMediaFunctions.clsMatroskaFileAudioStream
Imports VelsaVo
Imports DevExpress.LookAndFeel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still disposes if releasing the container
        ' throws.
        Try
            ' Managed components are released only on an explicit dispose, and only if the
            ' designer created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents btnTagAndRename As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddSubFoldersFiles As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnExportToPDF As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbFindReplace As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PanelControlTagRenameMode As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControlSplitMode As DevExpress.XtraEditors.PanelControl
    Friend WithEvents chkUseArtistInFileName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents bbtnGetInfofromFileName As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents XtraScrollableControl1 As DevExpress.XtraEditors.XtraScrollableControl

    ''' <summary>
    ''' Entries are looked up by integer key, so two files can share a name but not a key.
    ''' </summary>
    Dim _MatroskaFilesList As Dictionary(Of Integer, MatroskaFile)
    Dim _LastMatroskaFileID As Integer


    Private _OutputMode As String
    Dim ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private mLastFolder As String
    Private _LastFolderSelected As String
    Private _PathToMkvMergeExe As String
    Dim mdtFiles As System.Data.DataTable
    ''' <summary>
    ''' Holds the grid element found under a point, kept so a later handler can use it.
    ''' </summary>
    Private downHitInfo As GridHitInfo

    Private _AudioStreams As List(Of clsAudioStream)


    Private _LastRowHandleAdded As Integer
    ''' <summary>
    ''' This is the form's own private event, separate from the grid view's sort event.
    ''' </summary>
    Private Event CustomColumnSort As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventHandler

    Private IsShortCut As Boolean

End Class
