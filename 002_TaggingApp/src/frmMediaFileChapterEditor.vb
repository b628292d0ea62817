' Designer-side half of a DevExpress form that pairs a chapter grid with buttons for saving,
' pasting, cue and chapter files, MusicBrainz tagging, audio-stream selection and extraction, plus
' two open-file dialogs and a toolbar. Dispose releases the designer's component container and
' then always hands off to the base form. The rest of the class is private working state: a
' chapter list, album tag strings, audio streams, cue tracks, a file duration and a grid hit-test
' result. It also declares two events for progress and debug output.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports VelsaVo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMediaFileChapterEditor
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone and only the base class cleans up.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally means the base form is disposed even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach with Handles clauses, and Friend exposes each control to the
    ''' rest of the assembly.
    ''' </summary>
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemoveSelected As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents nudNoOfChapters As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents btnAddNoOfChapters As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPaste As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenMKVFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents XtraOpenMKVMergeExeDialog As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents XtraOpenMKVFile As DevExpress.XtraEditors.XtraOpenFileDialog
    Friend WithEvents btnSaveCue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSaveChapterFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnMusicBrainzTagging As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSetAudioStream As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblAudioStream As DevExpress.XtraEditors.LabelControl
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents RepositoryItemTimeSpanEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTimeSpanEdit
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents btnGetChaptersFromCue As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnEditTags As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnSaveAsMKA As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnGetChaptersFromMBZ As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnInsertChapter As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblProcessInfo As Label
    Friend WithEvents btnExtractAudio As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents bbtnPreferences As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl

    ''' <summary>
    ''' Space-separated wildcard patterns for four extensions: two Matroska and two MPEG-4 container
    ''' types.
    ''' </summary>
    Private Const mSupportedFileMediaTypesForProcessing As String = "*.mka *.mkv *.m4a *.mp4"
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    Private _LastFolderSelected As String


    ''' <summary>
    ''' Two independent Boolean switches, each False until something assigns it.
    ''' </summary>
    Private _CreateMKAwithNoChapters As Boolean
    Private _RemoveVideoStreamAndSaveAsMKV As Boolean

    Private _ChapterList As List(Of clsChapter)
    Private mdtFiles As DataTable
    Private _FileType As String

    ''' <summary>
    ''' The separate string fields below sit beside this object and are not tied to it by anything
    ''' in this file.
    ''' </summary>
    Private _AlbumTags As clsMKVAlbumTags
    Private _Artist As String
    Private _Title As String
    Private _Album As String
    Private _AlbumArtist As String
    Private _Year As String
    Private _Genre As String
    Private _Comment As String
    Private _NoOfChapters As String
    Private _MUSICBRAINZ_ALBUMARTISTID As String
    Private _MUSICBRAINZ_ALBUMID As String
    Private _AudioStreams As List(Of clsAudioStream)

    Private _CurrentFefaultAudioStream As Integer
    ''' <summary>
    ''' Holds a GridHitInfo, so it can keep the grid position found by an earlier hit test until a
    ''' later mouse event reads it.
    ''' </summary>
    Private downHitInfo As GridHitInfo
    Private OrderFieldName As String
    Private _LastIndex As Decimal

    Private TextScaleFactor As Double
    Private IsShortCut As Boolean

    ''' <summary>
    ''' Its type, clsCUETrack, points to cue-sheet data, held apart from the clsChapter list above.
    ''' </summary>
    Private mTrackList As List(Of clsCUETrack)
    Private _DurationOfFile As Long

    ''' <summary>
    ''' Visual Basic allows RaiseEvent only inside the declaring class, so these events can only be
    ''' fired from this form's own code.
    ''' </summary>
    Event ProgressChanged As ProgressChangedEventHandler
    Event DebugPrint As DebugPrintEventHandler

End Class
