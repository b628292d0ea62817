' Startup code for the encoder form. Main applies global DevExpress WinForms settings and then
' runs a new frmAtmosEncode as the application's main window. The constructor builds the designer
' controls, opens the isolated-storage configuration manager, warms up the grid, applies the dark
' WXI skin and works out a text scale factor from the screen DPI. The fields hold the last-used
' encode settings and session state, starting empty or False.
Imports DevExpress.Data.Linq
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Collections.Concurrent
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports TagLib.Flac

Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm

    Private WithEvents btnAddFolderFiles As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnDecode As DevExpress.XtraEditors.SimpleButton
    Private WithEvents btnGetDDELocation As DevExpress.XtraEditors.SimpleButton

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread for COM-based features such
    ''' as dialogs and the clipboard.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()

        'Setup the look and feel of our app
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' These global settings are applied before Application.Run so that they are in place
        ' before the first form is created.
        DevExpress.XtraEditors.WindowsFormsSettings.ForceDirectXPaint()
        DevExpress.XtraEditors.WindowsFormsSettings.SetPerMonitorDpiAware()
        DevExpress.XtraEditors.WindowsFormsSettings.CompactUIMode = DefaultBoolean.True
        DevExpress.XtraEditors.WindowsFormsSettings.EnableFormSkins()
        DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = New Font("Tahoma", 8)
        DevExpress.XtraEditors.WindowsFormsSettings.AllowAutoScale = DefaultBoolean.True
        DevExpress.XtraEditors.WindowsFormsSettings.AllowDpiScale = True
        DevExpress.XtraEditors.WindowsFormsSettings.AllowRoundedWindowCorners = DefaultBoolean.True
        DevExpress.XtraEditors.WindowsFormsSettings.TrackWindowsAccentColor = DefaultBoolean.True


        'Run app
        Application.Run(New frmAtmosEncode())

    End Sub

    Dim WithEvents frmDecoder As frmAtmosDecode

    ''' <summary>
    ''' WithEvents lets this form handle the controller's events, and the controller is created
    ''' together with the form.
    ''' </summary>
    Private WithEvents _DolbyEncodeBatchController As New DolbyEncodeBatchController
    Private _LastFolderSelected As String = ""
    Private _LastChannelLayoutUsed As String = ""
    Private _ChannelLayoutDefsFolder As String = ""
    Private _LastEncodeFrameRate As String = ""
    Private _DolbyEncoderFolder As String = ""
    Private _LastEncodeFormat As String = ""
    Private _LastOpimisedDatarate As Boolean = False
    Private _LastEncodeDatarate As String = ""
    Private _LastEncodePrePend As String = ""
    Private _LastDEE_DRC As String = ""
    Private _LastDEE_Dialnorm As String = ""
    Private _LastDEE_OutputFolder As String = ""
    Private _LastOutputMKV As Boolean = False
    Private _LastOutputM4A As Boolean = False
    Private _LastOutputMP4 As Boolean = False
    Private _ListOfFilesAddedInThisSession As New List(Of String)


    Private _NewPROCESSQUEUE As Boolean = True
    Private _InAutoDecodeMode As Boolean = False

    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' The "PriraVan1" key selects which stored configuration is read and written.
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager("PriraVan1")

        'This only forces the grid view to load in the background so launching the folder select is quicker.
        GridControl1.ForceInitialize()

        'Setup the look and feel of our app
        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("WXI", DevExpress.LookAndFeel.SkinSvgPalette.WXICompact.Darkness)


        Try
            ' Screen DPI is compared with 96, the 100% baseline, so 144 DPI gives a factor of 1.5.
            TextScaleFactor = GridControl1.DeviceDpi / 96
        Catch ex As Exception
            ' If the DPI cannot be read, a factor of 1 means text is not scaled.
            TextScaleFactor = 1
        End Try

    End Sub

    ''' <summary>
    ''' Holds space-separated wildcard patterns, one for each accepted input extension.
    ''' </summary>
    Private mSupportedFileMediaTypesForProcessing As String = "*.wav *.w64 *.wv *.wavpack"

End Class
