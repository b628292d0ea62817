' Holds the declarations for a DevExpress form that manages media files for music, music videos,
' movies and TV series: its buttons, check box and one SQL data source per media category, plus
' the events it raises and the state it keeps. That state covers per-category folder settings,
' data tables, directory lists and a queue of folders to process, and CSV export options. Dispose
' releases the designer's component container before handing off to the base form.
Imports System.ComponentModel
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Reflection.Metadata
Imports DevExpress.Accessibility
Imports DevExpress.Utils.Paint
Imports DevExpress.DataProcessing
Imports MMHDatabase
Imports Microsoft.EntityFrameworkCore
Imports TaggingApp.IsolatedStorage
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.Utils.SystemColorResources
Imports DevExpress.XtraEditors.Filtering.Templates
Imports System.Security.Cryptography
Imports DevExpress.Utils

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the components
        ' throws.
        Try
            ' Components are disposed only on an explicit Dispose (disposing is True), not during
            ' finalization, when managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkShowAllGridGroups As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnPrint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SqlDataSourceMusic As DevExpress.DataAccess.Sql.SqlDataSource
    Friend WithEvents SqlDataSourceMusicVideos As DevExpress.DataAccess.Sql.SqlDataSource
    Friend WithEvents SqlDataSourceMovies As DevExpress.DataAccess.Sql.SqlDataSource
    Friend WithEvents SqlDataSourceTVSeries As DevExpress.DataAccess.Sql.SqlDataSource
    Friend WithEvents btnUpdateMKVStats As DevExpress.XtraEditors.SimpleButton

#Region "Form Variables"

    Public Event AddNewSongToPlayList As AddNewSongToPlayListEventHandler

    Private _BGWorkerComplete As Boolean
#End Region

#Region "User Settings Variables"

    Dim ConfigManager As IsolatedStorage.ConfigurationManager

    ''' <summary>
    ''' Each media category keeps its own folder setting, matching the four SqlDataSource fields
    ''' above.
    ''' </summary>
    Private _MusicFolders As String
    Private _MusicVideoFolders As String
    Private _MovieFolders As String
    Private _TVSeriesFolders As String

    ''' <summary>
    ''' These tables start as Nothing and must be created before rows are added.
    ''' </summary>
    Private _mdtFolders As DataTable
    Private _mdtFiles As DataTable
    Private _mdtVideoFiles As DataTable
    Private _mdtEpisodeFiles As DataTable
    Dim TextScaleFactor As Double

    Public Event AddNewRow As AddNewRowEventHandler

    Private _ListOfDirectoriesToProcess As List(Of clsFolderToProcess)
    ''' <summary>
    ''' A ConcurrentQueue lets several threads enqueue and dequeue folders without extra locking,
    ''' unlike the plain List above it.
    ''' </summary>
    Private _CurrentQueOfDirectoriesToProcess As System.Collections.Concurrent.ConcurrentQueue(Of clsFolderToProcess)
    Private _ListOfMediaDirectoriesInDatabase As List(Of clsFolderInDatabase)
    Private _DirectoriesToReport As List(Of clsMediaFolderInfo)

    Private _MusicFolderProcessor As clsMediaFileFolderProcessor

    Private mSourceFolderName As String
    Private mFolderName As String
    Private mFolderCount As Integer

    ''' <summary>
    ''' The array starts as Nothing, so it must be sized before any element is read or written.
    ''' </summary>
    Private columnWidths() As Integer

    Private mCSVFolderNameIndex As Integer

    Private _CSVExportFolder As String
    Private _ExportSongsToCSV As Boolean
    Private _ExcludeExtrafanart As Boolean

    Private _ExcludeImages As Boolean

    Private mCSVFileName As String
    Private mImportingCSVFile As Boolean
    Private mCSVWriter As CSVWriter
    Public Event CustomColumnSort As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventHandler

    Private mMediaFolders As System.Collections.ObjectModel.Collection(Of String)


#End Region

End Class
