Imports System.ComponentModel
Imports System.IO
Imports System.Runtime
Imports System.Windows.Forms
Imports DevExpress.Charts.ChartDesigner
Imports DevExpress.CodeParser
Imports DevExpress.Dialogs.Core.View
Imports DevExpress.LookAndFeel.Design
Imports DevExpress.PdfViewer.Internal
Imports DevExpress.Skins
Imports DevExpress.Utils
Imports DevExpress.Utils.Internal
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPrinting.Native.ExportOptionsPropertiesNames
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraSpreadsheet.Model
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraTreeList.Native
Imports Downloader
Imports FanartTv
Imports Hqub.MusicBrainz.API
Imports Hqub.MusicBrainz.API.Entities
Imports MMHDatabase
Imports VelsaVo
Imports Newtonsoft.Json
Imports TagLib
Imports TaggingApp.Settings
Imports TMDbLib.Objects.General

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMusicVideoScraper2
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

    Friend WithEvents GalleryControl1 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient1 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents btnSaveAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnScrape As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbxReleases As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents GalleryControl2 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient2 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents TabPane1 As DevExpress.XtraBars.Navigation.TabPane
    Friend WithEvents TabNavigationPage1 As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents TabNavigationPage2 As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents GalleryControl3 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient3 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents TabNavigationPage3 As DevExpress.XtraBars.Navigation.TabNavigationPage
    Friend WithEvents GalleryControl4 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient4 As DevExpress.XtraBars.Ribbon.GalleryControlClient
    Friend WithEvents btnRemoveAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupBox1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtAlbum As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtArtist As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtConcertName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbxTags As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents SplitContainerMain As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents SplitContainerGallery As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents btnCancelBatchProcessing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSaveNFOs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As BarManager
    Friend WithEvents barDockControlTop As BarDockControl
    Friend WithEvents barDockControlBottom As BarDockControl
    Friend WithEvents barDockControlLeft As BarDockControl
    Friend WithEvents barDockControlRight As BarDockControl
    Friend WithEvents PopUpMenuEdit As BarButtonItem
    Friend WithEvents PopUpMenuAddSimpleTag As BarButtonItem
    Friend WithEvents PopUpMenuAddPerformer As BarButtonItem
    Friend WithEvents BarHeaderItem1 As BarHeaderItem
    Friend WithEvents PopUpMenuDelete As BarButtonItem
    Friend WithEvents PopUpStaticLine As BarStaticItem
    Friend WithEvents PopupMenu1 As PopupMenu
    Friend WithEvents PopUpMenuAddGenre As BarButtonItem
    Friend WithEvents GroupControl2 As GroupControl
    Friend WithEvents txtUserYear As TextEdit
    Friend WithEvents LabelControl6 As LabelControl
    Friend WithEvents txtUserAlbum As TextEdit
    Friend WithEvents LabelControl4 As LabelControl
    Friend WithEvents LabelControl5 As LabelControl
    Friend WithEvents txtUserArtist As TextEdit
    Friend WithEvents txtUserGenre As TextEdit
    Friend WithEvents LabelControl7 As LabelControl
    Friend WithEvents btnSaveArtOnly As SimpleButton

    Private ConfigManager As IsolatedStorage.ConfigurationManager

    Private _VideoSCraper As clsVideoScraper

    Private _ReleaseList As List(Of TMDbLib.Objects.Movies.Movie)

    Private _BaseURL As String

    Private _SelectedTab As String

    Private _IsLoading As Boolean

    Private _IsDoingWebSearch As Boolean

    Private _ReleaseID As String

    Private _NFOFileToUpdate As String
    Private _MusicVideoDataList As List(Of clsListBoxTMDBdata)
    Private _NFOFileMusicDataSource As List(Of clsListBoxTMDBdata)

    Public Event ShowTagEditor As ShowTagEditorEventHandler
    Private mSupportedMusicVideoFileTypes As String
    Private mdtSources As DataTable
    Private mCurrentFolderToProcess As DirectoryInfo
    Private mCurrentConcertFolderName As String
    Private mArtistName As String
    Private mConcertName As String
    Private mYear As String
    Private mGenre As String
    Private mTMDBID As String
    Private _UseJRiverXMLfiles As Boolean

    Private mAutoScraping As Boolean
    Private mAutoSaveMode As Boolean
    Private mConcertTitle As String
End Class
