' Holds the batch launcher form's shared state: a background worker, a folder-processing helper
' and a replay-gain output helper whose events the form can handle, file-type filters, folder
' progress counters, option flags and a cancel flag. The constructor builds the designer controls,
' then fetches the configuration manager for the application's product name.
Imports System.ComponentModel

Imports AudioInfo

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.XtraEditors.ViewInfo

Imports MMHDatabase

Partial Public Class frmMusicAudioBatchLauncher
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents _BGWorker As New clsBGWorker
    Private WithEvents mProcessFolders As New clsMusicVideoProcessing
    Private WithEvents mObjRunReplyaGainAndCaptureOutput As New RunReplyaGainAndCaptureOutput
    ''' <summary>
    ''' Dot-prefixed extensions separated by spaces, unlike the wildcard patterns below.
    ''' </summary>
    Private mSupportedsForTagging As String = ".flac .mp3 .wav .wavpack .m4a .mp4 .dsf .ape .aiff .mpc .ogg"
    Private mSupportedAudioFileTypesForProcessing As String = "*.mka *.avi *.flac *.dsf *.m4a *.mp3 *.aac *.ape *.wav *.w64 *.wavpack *.wma"


    Public Sub New()
        InitializeComponent()
        ConfigManager = Global.TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub
    ''' <summary>
    ''' Progress counters, both starting at zero.
    ''' </summary>
    Private mNoOfFoldersToProcess As Integer = 0
    Private mNoOfFoldersProcessed As Integer = 0
    Private _LastAudioBatchCommandUsed As String = "1"
    Private _RemoveReplayGain As Boolean = False
    Private _GetExistingReplayGain As Boolean = False
    Private _AnalyzeReplayGain As Boolean = False
    Private _Algorithm As String = "ITU-R BS.1770"
    Private _OnlyCheckForMissingArt As Boolean = True
    Private _CurrentFolder As String = ""
    Private mCancelProcessing As Boolean = False
    Private _CreateNewDRFiles As Boolean = False
    Private _DoSilentChannelAudioCheck As Boolean = True

#Region "Private Methods"


#Region "Private Properties"

    ''' <summary>
    ''' One lock object per form instance, so every block that synchronizes on it excludes the
    ''' others.
    ''' </summary>
    Private oDRLock As New Object

#End Region

    Private WithEvents frmAlbumArt As frmShowAlbumArt
    Private _DoubleClickInProgress As Boolean = False

    ''' <summary>
    ''' Overrides the DevExpress show mode so the form appears after initialization.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowMode() As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property


#End Region

End Class
