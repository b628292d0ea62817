' Windows form that lists multichannel audio files in a DevExpress grid and records which remix
' operation the user has chosen. The constructor and Load handler restore saved settings, build
' the mdtSources table and bind it to GridView1. Rows arrive through AddRecordToGridView, or from
' other threads through UpdateGrid, which hands them to the UI thread. CheckIfRemixOptionSelected
' copies each remix checkbox into its private flag and rejects the case where none is ticked, and
' GetNumberOfSourceChannelsToFind turns the first ticked option, in a fixed order, into the
' channel count that source files must have. The flags, processor count and output folder are
' form-level state shared by these steps.
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraDiagram
Imports DevExpress.DataAccess.Native
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports System.Runtime.CompilerServices

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' The configuration manager is fetched here so it exists before Load runs;
        ' GetPreferenceSettings fetches it again for the same product name.
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        Try
            ' The scale is the grid's DPI relative to the 96 DPI baseline, so at 120 DPI it is
            ' 1.25. The fixed column widths in Load are multiplied by it, so the Type column
            ' becomes 45 * 1.25 = 56.25, stored as 56.
            TextScaleFactor = Me.GridControl1.DeviceDpi / 96
        Catch ex As Exception
            ' If the DPI cannot be read, widths stay at their unscaled design values.
            TextScaleFactor = 1.0
        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Space-separated wildcard patterns naming the audio formats this form accepts for processing.
    ''' </summary>
    Protected mSupportedFileMediaTypesForProcessing As String = "*.flac *.wav *.w64 *.dsf *.wv *.wavpack"


    ''' <summary>
    ''' Declared WithEvents so that handlers in the class can attach to the worker's events with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents _BGWorker As clsBGWorker = New clsBGWorker

    Private WithEvents _ChainedConversion As clsConversion = New clsConversion
    Private _FoldersProcessed As New Dictionary(Of String, DateTime)

    ''' <summary>
    ''' Starts at 2. GetPreferenceSettings caps it at 4 on larger machines and then replaces it with
    ''' the stored setting.
    ''' </summary>
    Private _NoOfProcessors As Integer = 2
    '       Determines the maximum number of BGWorkers to run in parallel

    Private _LastOutputFolder As String = ""
    '       Used when saving a file as all files saved to the same folder as last one selected

    Private _SubFolderCount As Integer = 0
    '       Used in sub-folder processing
    Private _ChannelsSelectedToInvert As String = ""
    'used when ChkInvert used to remember channels selected

    Private _BackUpParentFolder As String = ""

    ''' <summary>
    ''' These flags hold a snapshot of the remix checkboxes. CheckIfRemixOptionSelected refreshes
    ''' them, so they are only current after that call.
    ''' </summary>
    Private _UserDefinedRemix As Boolean = False
    Private _AddSilentChannelToQuad As Boolean = False
    Private _AddSilentAddCandLFEToQuad As Boolean = False
    Private _AddSilentCto5chFile As Boolean = False
    Private _AddSilentLFEto5chFile As Boolean = False
    Private _RemoveSilentCentreChannel As Boolean = False
    Private _RemoveCentreAndSubChannels As Boolean = False
    Private _RemixTo5pt1From7pt1 As Boolean = False
    Private _InvertChannelPhase As Boolean = False
    Private _RefreshSilentChannels As Boolean = False
    Private _DoRemixSpecial As Boolean = False
    Private _ConvertDTSFLACtoPCMFLAC As Boolean = False
    Private _RemixPenteo41Channels As Boolean = False
    Private _MoveQuadChannelsToRear As Boolean = False
    Private _QuadRearsToSLSR As Boolean = False
    Private _QuadRearsToBLBR As Boolean = False
    Private _RemixMCHtoStereo As Boolean = False
    ''' <summary>
    ''' Also loaded from the saved "UsesEAC" setting when preferences are read.
    ''' </summary>
    Private _UsesEAC3 As Boolean = False
    Private _5pt1RearsToSLSR As Boolean = False
    Private _5pt1SidesToBLBR As Boolean = False

    Private _ProcessorCount As Integer = 1

    Private cncl As New CancellationTokenSource

    ''' <summary>
    ''' Supplies the required source channel count when the user-defined remix option is chosen.
    ''' </summary>
    Private _UserDefinedRemixNoOfInputChannels As Integer = 0
    Private _UserDefinedRemixChannelsList As String = ""
    Private _UserDefinedRemixName As String = ""
    Private _UserDefinedRemixNoOfOututChannels As Integer = 0
    Private _UserDefinedInputChannelsList As New List(Of Integer)
    ''' <summary>
    ''' Holds a channel count as text ("4", "5", "6", "8"), or one of the markers "REFRESHSILENT" or
    ''' "Any", or empty when no option matches.
    ''' </summary>
    Private _NO_OF_SOURCE_CHANNELS_TO_FIND As String = ""
    Private _EXPERT_MODE As Boolean = False


    Dim TextScaleFactor As Double = 1.0

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Saved form settings and preferences are applied before the grid is built, so the
        ' restored output location and processor count appear in the controls.
        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()

        ' Auto width is off while the fixed widths are assigned and is turned back on at the end,
        ' so the remaining columns then stretch to fill the view.
        GridView1.OptionsView.ColumnAutoWidth = False
        GridControl1.AllowDrop = True
        btnAddFolderFiles.Enabled = True
        btnAddFiles.Enabled = True
        chkUseEAC3.Enabled = False


        ' for processing progress feedback
        LabelProgress.Text = ""

        ' Each column is added by name only, so every column holds String values.
        mdtSources = New DataTable
        With mdtSources.Columns
            .Add("MediaFileName")
            .Add("Type")
            .Add("Folder")
            .Add("Artist")
            .Add("Title")
            .Add("Album")
            .Add("AlbumArtist")
            .Add("Year")
            .Add("Comments")
            .Add("Genre")
            .Add("Rate")
            .Add("Channels")
            .Add("ChLayout")
        End With

        ' The grid creates its columns from the table when it is bound, so the binding must happen
        ' before the Columns("...") lookups below.
        GridControl1.DataSource = mdtSources  ' Files loading grid
        With Me.GridView1
            .Columns("MediaFileName").Caption = "File Name"
            .Columns("Type").Width = 45 * TextScaleFactor
            .Columns("Type").OptionsColumn.FixedWidth = True
            .Columns("Type").OptionsColumn.AllowSize = False
            .Columns("Type").OptionsColumn.ReadOnly = True
            .Columns("Type").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            .Columns("Type").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

            .Columns("Folder").Visible = True
            .Columns("Folder").OptionsColumn.ReadOnly = True
            .Columns("Folder").OptionsColumn.AllowShowHide = False
            .Columns("Artist").OptionsColumn.ReadOnly = True
            .Columns("Title").OptionsColumn.ReadOnly = True
            .Columns("Album").OptionsColumn.ReadOnly = True
            .Columns("AlbumArtist").OptionsColumn.ReadOnly = True
            .Columns("AlbumArtist").Caption = "Album Artist"
            .Columns("AlbumArtist").Visible = False
            .Columns("Genre").Visible = False
            .Columns("Genre").OptionsColumn.ReadOnly = True
            .Columns("Comments").Visible = False
            .Columns("Comments").OptionsColumn.ReadOnly = True
            .Columns("Year").OptionsColumn.ReadOnly = True
            .Columns("Year").Width = 50 * TextScaleFactor
            .Columns("Year").OptionsColumn.FixedWidth = True
            .Columns("Year").OptionsColumn.AllowSize = False
            .Columns("Year").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            .Columns("Year").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

            .Columns("Rate").OptionsColumn.ReadOnly = True
            .Columns("Rate").Width = 55 * TextScaleFactor
            .Columns("Rate").OptionsColumn.FixedWidth = True
            .Columns("Rate").OptionsColumn.AllowSize = False
            .Columns("Rate").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            .Columns("Rate").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

            .Columns("Channels").OptionsColumn.ReadOnly = True
            .Columns("Channels").Width = 60 * TextScaleFactor
            .Columns("Channels").OptionsColumn.FixedWidth = True
            .Columns("Channels").OptionsColumn.AllowSize = False
            .Columns("Channels").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            .Columns("Channels").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

            .Columns("ChLayout").OptionsColumn.ReadOnly = True
            .Columns("ChLayout").Caption = "Layout"

        End With

        ' Because every table column is a String, the DateTime branch is not taken for these
        ' columns and each one gets the Excel-style filter popup.
        For Each xGridColum As GridColumn In GridView1.Columns
            If xGridColum.ColumnType = GetType(DateTime) Then
                xGridColum.OptionsFilter.FilterPopupMode = FilterPopupMode.DateSmart
            Else
                xGridColum.OptionsFilter.FilterPopupMode = FilterPopupMode.Excel

            End If
        Next
        GridView1.OptionsView.ColumnAutoWidth = True
    End Sub
    ''' <summary>
    ''' Adds one row to mdtSources using the table's own schema. Any failure while building or
    ''' adding the row is caught, so the caller carries on and that row is simply absent.
    ''' </summary>
    Private Sub AddRecordToGridView(pMediaFileName As String, pType As String, pFolder As String, pArtist As String, pAlbum As String, pTitle As String,
                                      pAlbumArtist As String, pYear As String, pComments As String, pGenre As String, pSampleRate As String, pChannels As String, pLayout As String)

        Try
            Dim xDatarow As DataRow = mdtSources.NewRow
            xDatarow("MediaFileName") = pMediaFileName
            xDatarow("Type") = pType
            xDatarow("Folder") = pFolder
            xDatarow("Artist") = pArtist
            xDatarow("Album") = pAlbum
            xDatarow("Title") = pTitle
            xDatarow("Rate") = pSampleRate
            xDatarow("Channels") = pChannels
            xDatarow("AlbumArtist") = pAlbumArtist
            xDatarow("Year") = pYear
            xDatarow("Comments") = pComments
            xDatarow("Genre") = pGenre
            xDatarow("ChLayout") = pLayout

            mdtSources.Rows.Add(xDatarow)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The row must come from mdtSources.NewRow; a row belonging to another table makes Rows.Add
    ''' throw, and that exception is caught here. DoEvents lets the grid repaint between additions.
    ''' </summary>
    Private Sub AddRecordToGridView(pDataRow As DataRow)
        Try

            mdtSources.Rows.Add(pDataRow)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so the label text is set on the UI thread before this method returns.
    ''' </summary>
    Private Sub UpdateLabel(pText As String)
        If Me.Label1.InvokeRequired Then
            Me.Label1.Invoke(Sub() Me.Label1.Text = pText)
        Else
            Me.Label1.Text = pText
        End If
        Application.DoEvents()
    End Sub

    Private Sub ShowInfo(pInfo As String) Handles _ChainedConversion.LogInfo
    End Sub

    Private Sub UpdateGrid(pDataRow As DataRow)
        ' BeginInvoke queues UpdateGrid1 on the grid's thread without waiting, so a background
        ' caller keeps running and the row appears later.
        GridControl1.BeginInvoke(Sub() Me.UpdateGrid1(pDataRow))
    End Sub
    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            ' Makes the DevExpress form display only after its initialization has finished.
            Return FormShowMode.AfterInitialization
        End Get
    End Property
    Private Sub GetPreferenceSettings()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        _LastFolderSelected = ConfigManager.Read("LastResampleFolder", "")
        _UseParallelConversion = ConfigManager.ReadBoolean("UseParallelConv", True)
        _MaxConversionTasks = ConfigManager.Read("MaxConvTasks", 2)
        _MaxOverSamplingTasks = ConfigManager.Read("MaxOverSampTasks", 2)
        ' The saved output location is shown in the combo box as text.
        _OutputFileLocation = ConfigManager.Read("LastOutputFileLoc", "")

        cboOutputFiles.Text = _OutputFileLocation

        _LastOutputFolder = ConfigManager.Read("LastRemixOutputFolder", "")
        ' The last output folder is restored only if it still exists on disk; otherwise the
        ' destination box keeps its current text.
        If System.IO.Directory.Exists(_LastOutputFolder) Then
            txtDestination.Text = _LastOutputFolder
        End If


        _UsesEAC3 = ConfigManager.ReadBoolean("UsesEAC", False)
        chkUseEAC3.Checked = _UsesEAC3

        ' With 8 processors the default becomes 4. With 2 or 3 processors it stays at the field's
        ' starting value of 2. Either way the spin edit's maximum is the real processor count.
        Dim xNoOfProcessors As Integer = System.Environment.ProcessorCount
        If xNoOfProcessors > 4 Then
            _NoOfProcessors = 4
        End If

        SpinEditProcessors.Properties.MaxValue = xNoOfProcessors
        '       Retrieve stored No of Conversion tasks from settings (Advanced Settings form)
        Try

            ' The stored setting overrides the default computed above. If reading or converting it
            ' throws, the catch block falls back to 2.
            _NoOfProcessors = modUtils.GetInt(ConfigManager.Read("RemixNoOfProcesses", _NoOfProcessors))
            SpinEditProcessors.Value = _NoOfProcessors

        Catch ex As Exception
            _NoOfProcessors = 2
            SpinEditProcessors.Value = _NoOfProcessors

        End Try

    End Sub

    ''' <summary>
    ''' Copies every remix checkbox into its flag, then returns False and warns the user when none
    ''' is ticked. The EAC3 option is copied but is not counted as a remix choice, so ticking only
    ''' it still triggers the warning.
    ''' </summary>
    Private Function CheckIfRemixOptionSelected() As Boolean
        _AddSilentChannelToQuad = chkAddSilentChannelToQuad.Checked
        _AddSilentAddCandLFEToQuad = chkAddSilentCandLFEtoQuad.Checked
        _AddSilentCto5chFile = chkAddSilentCto5chFile.Checked
        _AddSilentLFEto5chFile = chkAddSilentLFEto5chFile.Checked
        _RemoveSilentCentreChannel = chkRemoveSilentCentreChannel.Checked
        _RemoveCentreAndSubChannels = chkRemoveCentreAndSubChannels.Checked
        _RemixTo5pt1From7pt1 = chkRemix7pt1To5pt1.Checked
        _InvertChannelPhase = chkInvertChannelPhase.Checked

        _UserDefinedRemix = ChkRemixUserDefined.Checked
        _RefreshSilentChannels = chkRefreshSilentChannels.Checked
        _DoRemixSpecial = chkRemixSpecial.Checked
        _ConvertDTSFLACtoPCMFLAC = chkConvertDTSFLACtoPCMFLAC.Checked
        _RemixPenteo41Channels = chkRemixPenteo.Checked
        _MoveQuadChannelsToRear = chkMoveQuadRears.Checked
        _QuadRearsToSLSR = chkQuadBackToSLSR.Checked
        _QuadRearsToBLBR = chkQuadSidesToBLBR.Checked
        _5pt1RearsToSLSR = chk5pt1BackToSLSR.Checked
        _5pt1SidesToBLBR = chk5pt1SidesToBLBR.Checked
        _RemixMCHtoStereo = chkRemixMCHtoStereo.Checked

        _UsesEAC3 = chkUseEAC3.Checked

        If _AddSilentChannelToQuad = False And _AddSilentAddCandLFEToQuad = False And _AddSilentCto5chFile = False And _AddSilentLFEto5chFile = False And _RemoveSilentCentreChannel = False And
            _RemoveCentreAndSubChannels = False And _RemixTo5pt1From7pt1 = False And _InvertChannelPhase = False And _UserDefinedRemix = False And _RefreshSilentChannels = False And
            _DoRemixSpecial = False And _ConvertDTSFLACtoPCMFLAC = False And _RemixPenteo41Channels = False And _MoveQuadChannelsToRear = False And
            _QuadRearsToSLSR = False And _QuadRearsToBLBR = False And _5pt1RearsToSLSR = False And _5pt1SidesToBLBR = False And _RemixMCHtoStereo = False Then

            XtraMessageBox.Show("You must select a Remix Option from the checkboxes at top first. This ensures only compatible source" & vbCrLf &
                                " audio files with correct number of channels are loaded for your intended processing/conversion",
                                "Warning", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Options are tested in this fixed order and the first ticked one decides the result. For
    ''' example, if both the 7.1-to-5.1 and the invert-phase boxes are ticked, the result is "8",
    ''' not "6".
    ''' </summary>
    Private Sub GetNumberOfSourceChannelsToFind()
        If chkAddSilentChannelToQuad.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "4"
        ElseIf chkAddSilentCandLFEtoQuad.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "4"
        ElseIf chkRemoveSilentCentreChannel.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "5"
        ElseIf chkRemoveCentreAndSubChannels.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "6"
        ElseIf chkAddSilentCto5chFile.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "5"
        ElseIf chkAddSilentLFEto5chFile.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "5"
        ElseIf chkRemix7pt1To5pt1.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "8"
        ElseIf chkInvertChannelPhase.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "6"
        ElseIf ChkRemixUserDefined.Checked Then
            ' The Integer count is converted to text on assignment, so a count of 6 becomes "6".
            _NO_OF_SOURCE_CHANNELS_TO_FIND = _UserDefinedRemixNoOfInputChannels
        ElseIf chkRefreshSilentChannels.Checked Then
            ' A marker rather than a number; the channel count is not fixed for this option.
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "REFRESHSILENT"
        ElseIf chkConvertDTSFLACtoPCMFLAC.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "6"
        ElseIf chkRemixPenteo.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "6"
        ElseIf chkMoveQuadRears.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "4"
        ElseIf chkQuadBackToSLSR.Checked Or chkQuadSidesToBLBR.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "4"
        ElseIf chk5pt1BackToSLSR.Checked Or chk5pt1SidesToBLBR.Checked Then
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "6"
        ElseIf chkRemixMCHtoStereo.Checked Then
            ' A marker meaning that a source with any number of channels is accepted for the
            ' stereo downmix.
            _NO_OF_SOURCE_CHANNELS_TO_FIND = "Any"
        Else
            _NO_OF_SOURCE_CHANNELS_TO_FIND = ""

        End If



    End Sub

End Class
