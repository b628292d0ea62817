' Sets up the channel volume form and lays out its per-file volume controls. The constructor gets
' the configuration manager, and Load then uses it to restore saved settings into fields, editors
' and shared global flags before colouring the legend labels and setting which controls are
' enabled. AddNewFileVolumeControl appends each uctrlChannelVolumes to mVolumeControls, tagged
' with its array index. LayoutControls arranges them in one, two or three columns to fit the
' scroll area, and EnableDisableControls ties the gain, target and limiter editors to whether any
' loaded file allows gain edits. Closing kills any process named by gLastChannelPlayProcessName.
Imports System.ComponentModel
Imports System.Diagnostics.Eventing.Reader
Imports System.Globalization
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraBars.ToolbarForm
Imports DevExpress.XtraEditors
Imports FlacLibSharp
Imports VelsaVo

Partial Public Class frmChannelVolume
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' ConfigManager is assigned here, after InitializeComponent, because the Load handler reads
    ''' form and preference settings through it and would fail if it were still unset.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
        Me.DoubleBuffered = True

    End Sub

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so Length, Count and For Each work before any
    ''' file is added. It grows one element at a time in AddNewFileVolumeControl, and each control's
    ''' Tag equals its index here.
    ''' </summary>
    Dim mVolumeControls As uctrlChannelVolumes() = {}
    ''' <summary>
    ''' Space-separated wildcard patterns for the media file extensions accepted for processing.
    ''' </summary>
    Dim mSupportedFileMediaTypesForProcessing As String = "*.flac *.wav *.w64  *.wv *.m4a *.dsf *.mka *.mkv *.mp4"
    Dim _LastFolderSelected As String = ""
    Dim _OutputFileLocation As String = ""
    Dim _BackUpParentFolder As String = ""
    Dim _LastOutputFolder As String = ""
    ''' <summary>
    ''' Defaults to 2. GetPreferenceSettings raises it to 4 on machines with more than four cores
    ''' and then replaces it with any saved value.
    ''' </summary>
    Dim _NoOfProcessors As Integer = 2
    Dim _UseIndividualChannelTargets As Boolean = False

    Dim _ApplyLimiter As Boolean = False
    Dim _LimiterMode As Integer = 1
    Dim _NoOfFilesLoading As Integer = 0
    ''' <summary>
    ''' Stays True while Load pushes saved settings into the editors, so it marks the period when
    ''' control values come from configuration rather than from the user.
    ''' </summary>
    Dim _IsLoading As Boolean = True
    Dim _AutoSaveDRfile As Boolean = True

    Private Sub frmChannelVolume_Load(sender As Object, e As EventArgs) Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)
        GetPreferenceSettings()
        Me.btnClear.Enabled = False
        Me.lblDR.Visible = False
        ' Cleared only after GetPreferenceSettings, so every editor value assigned while restoring
        ' settings happens while the flag is still True.
        _IsLoading = False

        ' ColorTranslator.FromHtml parses HTML hex notation. Labels 1 to 6 share one colour, and
        ' labels 7 to 14 each get their own, forming a fixed colour scale.
        colorLabel1.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel2.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel3.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel4.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel5.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel6.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
        colorLabel7.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF3200")
        colorLabel8.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF5000")
        colorLabel9.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9600")
        colorLabel10.BackColor = System.Drawing.ColorTranslator.FromHtml("#FFD100")
        colorLabel11.BackColor = System.Drawing.ColorTranslator.FromHtml("#C8FF00")
        colorLabel12.BackColor = System.Drawing.ColorTranslator.FromHtml("#96FF00")
        colorLabel13.BackColor = System.Drawing.ColorTranslator.FromHtml("#46FF00")
        colorLabel14.BackColor = System.Drawing.ColorTranslator.FromHtml("#14FF14")

        ' Runs last, once the limiter flag has been read. At load mVolumeControls is still empty,
        ' so the gain and target editors and Clear start disabled, while Disparity Check is
        ' enabled.
        EnableDisableControls()

    End Sub

    ''' <summary>
    ''' Kills every process whose name matches gLastChannelPlayProcessName and waits for each to
    ''' exit, so player processes do not outlive the form. The inner catch lets one failed kill not
    ''' stop the rest, and the outer catch keeps an exception from escaping the Closing handler.
    ''' </summary>
    Private Sub frmChannelVolume_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Dim bProcesses = Process.GetProcessesByName(gLastChannelPlayProcessName)
            For Each bProcess In bProcesses
                Try
                    bProcess.Kill()
                    bProcess.WaitForExit()
                Catch exKill As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads each key with a default used when it is missing. Decimal keys have commas replaced by
    ''' dots before parsing, so a value saved as "-3,5" becomes "-3.5" and GetDecimal returns -3.5
    ''' instead of failing or misreading the separator.
    ''' </summary>
    Private Sub GetPreferenceSettings()
        _LastFolderSelected = ConfigManager.Read("LastVolumeFolder", "")

        _OutputFileLocation = ConfigManager.Read("LastVolOutputFileLoc", "")
        Me.cboOutputFiles.Text = _OutputFileLocation

        _FrontTarget = GetDecimal(ConfigManager.Read("ChannelVolFrontTarget", "0").Replace(",", "."))
        _CentreTarget = GetDecimal(ConfigManager.Read("ChannelVolCTarget", "0").Replace(",", "."))
        _LFETarget = GetDecimal(ConfigManager.Read("ChannelVolLFETarget", "-10").Replace(",", "."))
        _SideTarget = GetDecimal(ConfigManager.Read("ChannelVolSideTarget", "-3").Replace(",", "."))
        _NormTarget = GetDecimal(ConfigManager.Read("ChannelNormTarget", "-1").Replace(",", "."))
        _UseIndividualChannelTargets = ConfigManager.ReadBoolean("ChannelVolIndChannels", "0")
        Me.chkTargetIndividualChannels.Checked = _UseIndividualChannelTargets
        Me.spinFrontTarget.Value = _FrontTarget
        Me.spinCentreTarget.Value = _CentreTarget
        Me.spinLFETarget.Value = _LFETarget
        Me.spinRearTarget.Value = _SideTarget
        Me.spinNormaliseTarget.Value = _NormTarget

        _LastOutputFolder = ConfigManager.Read("LastVolumeOutputFolder", "")
        If System.IO.Directory.Exists(_LastOutputFolder) Then
            Me.txtDestination.Text = _LastOutputFolder
        End If


        ' The same key is read again further down into gSaveChannelLevelsToDRFile, so the form
        ' field and the global start with the same value.
        _AutoSaveDRfile = ConfigManager.ReadBoolean("ChannelVolAutoSaveDRfile", "1")

        _ApplyLimiter = ConfigManager.ReadBoolean("ChannelVolApplyLimiter", "0")
        _LimiterMode = GetInt(ConfigManager.Read("ChannelVolLimiterMode", "1"))
        Me.spinLimiterTarget.Value = GetDecimal(ConfigManager.Read("ChannelVolLimiterTarget", "0").Replace(",", "."))
        ' Copied into globals so that code outside this form sees the same limiter choice and
        ' mode.
        gApplyVolumeLimiter = _ApplyLimiter
        gLimiterMode = _LimiterMode
        Me.chkApplyLimiter.Checked = _ApplyLimiter

        gSaveChannelLevelsToDRFile = ConfigManager.ReadBoolean("ChannelVolAutoSaveDRfile", "1")
        gUseWindowsDefaultTempFolder = ConfigManager.ReadBoolean("ChannelVolUseWindowsTemp", "1")
        gTempFolderName = ConfigManager.Read("ChannelVolTempFolder", "")

        gReadFlacFile = ConfigManager.ReadBoolean("ChannelVolWavformReadFLAC", "1")
        gDisplayWavProcessingTime = ConfigManager.ReadBoolean("ChannelVolWavformTime", "0")

        ' With 8 cores the default becomes 4 and the spin maximum 8. With 4 cores the default
        ' stays 2 and the maximum is 4. A saved value then overrides the default.
        Dim nCores As Integer = System.Environment.ProcessorCount
        If nCores > 4 Then
            _NoOfProcessors = 4
        End If
        Me.SpinEditProcessors.Properties.MaxValue = nCores

        Try
            ' If reading or assigning the saved count throws, both the field and the spin editor
            ' fall back to 2.
            _NoOfProcessors = GetInt(ConfigManager.Read("VolumeNoOfProcesses", _NoOfProcessors))
            Me.SpinEditProcessors.Value = _NoOfProcessors

        Catch ex As Exception
            _NoOfProcessors = 2
            Me.SpinEditProcessors.Value = _NoOfProcessors

        End Try

        ' The case strings must match the combo text exactly. Text matching no case leaves
        ' _BackUpParentFolder at its earlier value, empty when first loaded. A user-defined folder
        ' that is blank or missing stores the literal "Output Folder Not set" in place of a path.
        Dim nOutputFile As String = cboOutputFiles.Text.Trim
        Select Case nOutputFile
            Case "Overwrite Source Files"
                _BackUpParentFolder = ""

            Case "Remix Folder (under Source)"
                _BackUpParentFolder = "#REMIXED#"

            Case "User Defined Folder"
                If Not Me.txtDestination.Text.Trim = "" Then
                    If System.IO.Directory.Exists(Me.txtDestination.Text.Trim) Then
                        _BackUpParentFolder = Me.txtDestination.Text.Trim
                    Else
                        _BackUpParentFolder = "Output Folder Not set"
                    End If
                Else
                    _BackUpParentFolder = "Output Folder Not set"
                End If

        End Select


        ' Publishes the chosen location through the global so other code uses the same backup
        ' target.
        gVolumeBackupLocation = _BackUpParentFolder
    End Sub

    ''' <summary>
    ''' Returns 0 for Nothing, DBNull or any conversion failure, so a bad setting never throws. The
    ''' en-US culture treats "." as the decimal point and "," as a thousands separator, so "1,000.5"
    ''' gives 1000.5. That is why callers turn "1,5" into "1.5" first, which avoids reading it as
    ''' 15.
    ''' </summary>
    Private Function GetDecimal(value As Object) As Decimal
        Try
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return 0D
            End If

            ' Use CultureInfo to handle thousand separators and decimal points
            Dim culture As New CultureInfo("en-US")
            Return CDec(Convert.ChangeType(value, GetType(Decimal), culture))

        Catch ex As Exception
            Return 0D
        End Try
    End Function

    ''' <summary>
    ''' Showing the add buttons raises the minimum width to 936, which forces a narrower form to
    ''' widen. Hiding them lowers the minimum to 830 and also shrinks the width to 830 while keeping
    ''' the current height.
    ''' </summary>
    Public Sub AllowSelectFoldersAndFiles(pValue As Boolean)
        If pValue Then
            btnAddFiles.Visible = True
            btnAddFolderFiles.Visible = True
            Me.MinimumSize = New Size(936, 480)
        Else
            btnAddFiles.Visible = False
            btnAddFolderFiles.Visible = False
            Me.MinimumSize = New Size(830, 480)
            Me.Size = New Size(830, Me.Size.Height)
        End If

    End Sub

    ''' <summary>
    ''' ReDim Preserve with the old length as the upper bound adds one slot, so a length of 3
    ''' becomes indices 0 to 3 and the new control goes at index 3. It starts hidden, stacked one
    ''' first-control height below the previous control, until LayoutControls positions it and makes
    ''' it visible.
    ''' </summary>
    Private Function AddNewFileVolumeControl() As uctrlChannelVolumes
        Dim nNoOfControls = mVolumeControls.Length
        'redim the array to accept a new control
        ReDim Preserve mVolumeControls(nNoOfControls)
        mVolumeControls(nNoOfControls) = New uctrlChannelVolumes
        Dim nControl = mVolumeControls(nNoOfControls)
        nControl.Name = "vcFile" & nNoOfControls.ToString
        nControl.Visible = False
        nControl.Parent = Me.XtraScrollableControl1
        If mVolumeControls.Length = 1 Then
            nControl.Left = 1
            nControl.Top = 2
        Else
            nControl.Left = 1
            nControl.Top = mVolumeControls(nNoOfControls - 1).Top + mVolumeControls(0).Height
        End If
        nControl.Tag = nNoOfControls   ' hold the array position here

        Return mVolumeControls(nNoOfControls)

    End Function

    ''' <summary>
    ''' Uses the widest control, with a floor of 500, plus 10 as the column pitch. It picks three
    ''' columns when the scroll area is wider than three pitches, two when wider than two, and
    ''' otherwise one. For example, widths up to 450 give a pitch of 510, and a 1600-wide area (over
    ''' 1530) places columns at Left 1, 510 and 1020.
    ''' </summary>
    Private Sub LayoutControls()
        Dim nPosition As Integer = 1
        Dim nMaxWidth As Integer = 0
        If mVolumeControls.Length = 0 Then Exit Sub
        For Each fileData In mVolumeControls
            nMaxWidth = Math.Max(fileData.Width, nMaxWidth)
        Next
        If nMaxWidth < 500 Then
            nMaxWidth = 500
        End If
        ' Resetting the scroll first keeps the Top values assigned below from being offset by the
        ' current scroll position.
        Me.XtraScrollableControl1.VerticalScroll.Value = 0
        If Me.XtraScrollableControl1.Width > (nMaxWidth + 10) * 3 Then
            Dim nNextLeftCol As Integer = 1
            Dim nNextMiddleCol As Integer = 1
            Dim nNextRightCol As Integer = nMaxWidth + 10
            Dim nNext4thCol As Integer = (nMaxWidth + 10) * 2
            ' Cycles through columns 1, 2 and 3, advancing to the next row only after the third
            ' column is filled.
            Dim nTriChannelLayoutColumn As Integer = 1
            For Each volume In mVolumeControls
                If nTriChannelLayoutColumn = 1 Then
                    If nPosition = 1 Then
                        volume.Top = 1
                    Else
                        ' For later rows, Top is the first control's height times (row − 1) plus
                        ' 3. With a height of 120, row 3 gives 243. Every control is assumed to
                        ' share the first control's height.
                        volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                    End If
                    volume.Left = nNextLeftCol
                    nTriChannelLayoutColumn = 2
                ElseIf nTriChannelLayoutColumn = 2 Then
                    If nPosition = 1 Then
                        volume.Top = 1
                    Else
                        volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                    End If
                    volume.Left = nNextRightCol
                    nTriChannelLayoutColumn = 3
                ElseIf nTriChannelLayoutColumn = 3 Then
                    If nPosition = 1 Then
                        volume.Top = 1
                    Else
                        volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                    End If
                    volume.Left = nNext4thCol
                    nTriChannelLayoutColumn = 1
                    nPosition += 1
                End If
                volume.Visible = True
            Next

        ElseIf Me.XtraScrollableControl1.Width > (nMaxWidth + 10) * 2 Then
            'dual column layout
            Dim nDuelChannelLayoutColumn As Boolean = True
            ' A Boolean alternates between left and right columns, so the row advances after each
            ' right-hand control.
            Dim nNextLeftCol As Integer = 1
            Dim nNextRightCol As Integer = nMaxWidth + 10

            For Each volume In mVolumeControls

                If nDuelChannelLayoutColumn Then
                    If nPosition = 1 Then
                        volume.Top = 1
                    Else
                        volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                    End If
                    volume.Left = nNextLeftCol
                    nDuelChannelLayoutColumn = False
                Else
                    If nPosition = 1 Then
                        volume.Top = 1
                    Else
                        volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                    End If
                    volume.Left = nNextRightCol
                    nDuelChannelLayoutColumn = True
                    nPosition += 1
                End If
                volume.Visible = True
            Next
        Else
            ' In single-column mode each control takes its own row at Left 1.
            For Each volume In mVolumeControls
                If nPosition = 1 Then
                    volume.Top = 1
                Else
                    volume.Top = (mVolumeControls(0).Height * nPosition) + 3 - mVolumeControls(0).Height
                End If
                volume.Left = 1
                nPosition += 1
                volume.Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' When one file starts playing, each control with a different FileName has its stop button
    ''' disabled, its time label reset through BeginInvokeSafe and its borders cleared. Controls
    ''' showing the same file name are left untouched.
    ''' </summary>
    Private Sub ChannelPlayer_StartedToPlay(pFileName As String)
        For Each volumeCtrl In mVolumeControls
            If Not volumeCtrl.FileName = pFileName Then
                volumeCtrl.uctrlChannelPlayer1.btnStop.Enabled = False
                volumeCtrl.lblPlayTime.BeginInvokeSafe(Sub()
                                                           volumeCtrl.lblPlayTime.Text = "- no file loaded -"
                                                       End Sub)
                volumeCtrl.ResetHighlightedBorders()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gain editing is enabled when at least one loaded control allows it. If counting throws,
    ''' everything stays disabled. The limiter option boxes also need _ApplyLimiter, and the limiter
    ''' target needs the user-defined option checked as well. Disparity Check stays enabled
    ''' regardless, and Clear is enabled when any control exists.
    ''' </summary>
    Private Sub EnableDisableControls()
        Dim bEditGainEnabled As Boolean = False
        Try
            Dim nEditGainEnabled As Integer = 0
            For Each volume In mVolumeControls
                If volume.EditGainAllowed Then nEditGainEnabled += 1
            Next
            If nEditGainEnabled > 0 Then
                bEditGainEnabled = True
            End If
        Catch ex As Exception

        End Try
        'multiple volume adjustments
        Me.btnApplyGain.Enabled = bEditGainEnabled

        Me.btnCopyGain.Enabled = bEditGainEnabled
        Me.btnApplyTargets.Enabled = bEditGainEnabled
        Me.btnApplyTargets.Enabled = bEditGainEnabled
        Me.btnDisparityCheck.Enabled = True

        'volume targets
        Me.btnCalcNormalisation.Enabled = bEditGainEnabled
        Me.LabelControl1.Enabled = bEditGainEnabled
        Me.chkTargetIndividualChannels.Enabled = bEditGainEnabled
        Me.spinFrontTarget.Enabled = bEditGainEnabled
        Me.LabelControl6.Enabled = bEditGainEnabled
        Me.spinCentreTarget.Enabled = bEditGainEnabled
        Me.LabelControl2.Enabled = bEditGainEnabled
        Me.spinLFETarget.Enabled = bEditGainEnabled
        Me.LabelControl3.Enabled = bEditGainEnabled
        Me.spinRearTarget.Enabled = bEditGainEnabled
        Me.LabelControl7.Enabled = bEditGainEnabled
        Me.spinNormaliseTarget.Enabled = bEditGainEnabled
        Me.LabelControl8.Enabled = bEditGainEnabled
        Me.lblNormTarget.Enabled = bEditGainEnabled
        Me.chkApplyLimiter.Enabled = bEditGainEnabled
        If Not bEditGainEnabled Then
            Me.chkLimiterOptionUseMin.Enabled = False
            Me.chkLimiterOptionUseAve.Enabled = False
            Me.chkLimiterOptionUseUserDefined.Enabled = False
            Me.spinLimiterTarget.Enabled = False
        Else
            If _ApplyLimiter Then
                Me.chkLimiterOptionUseMin.Enabled = True
                Me.chkLimiterOptionUseAve.Enabled = True
                Me.chkLimiterOptionUseUserDefined.Enabled = True
                Me.spinLimiterTarget.Enabled = chkLimiterOptionUseUserDefined.Checked
            Else
                Me.chkLimiterOptionUseMin.Enabled = False
                Me.chkLimiterOptionUseAve.Enabled = False
                Me.chkLimiterOptionUseUserDefined.Enabled = False
                Me.spinLimiterTarget.Enabled = False
            End If
        End If
        If mVolumeControls.Count > 0 Then
            Me.btnClear.Enabled = True
        Else
            Me.btnClear.Enabled = False
        End If

    End Sub

End Class
