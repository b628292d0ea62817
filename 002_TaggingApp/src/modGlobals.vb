Imports System.IO
Imports DevExpress.Utils.CommonDialogs
Imports TaggingApp.IsolatedStorage

''' <summary>
''' The program's globals (g*) and the helpers that use TaggingApp's own types. Generic helpers are
''' in VelsaVo's modUtils. Web addresses and keys are settings of the store (defaults: the local
''' stand-in service, see README).
''' </summary>
Module modGlobals

    Public gAppDataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MusicMediaHelper", "Settings")
    Public gVersionNumber As String = GetType(modGlobals).Assembly.GetName.Version.ToString(3)
    Public gBetaVersionNumber As String = ""

    ' Web addresses and keys: settings, read once at start.
    Public gURLtoVersionFiles As String = ReadWebSetting("URLtoVersionFiles", "mmh/MMHVersions.txt")
    Public gURLtoBetaVersionFiles As String = ReadWebSetting("URLtoBetaVersionFiles", "mmh/MMHBetaVersions.txt")
    Public gURLtoInstaller As String = ReadWebSetting("URLtoInstaller", "mmh/MMHInstaller.msi")
    Public gURLtoBetaInstaller As String = ReadWebSetting("URLtoBetaInstaller", "mmh/MMHBetaInstaller.msi")
    Public gFanArtTVAPIKey As String = ReadSetting("FanArtTVAPIKey", "")
    Public gFanArtTVClientKey As String = ReadSetting("FanArtTVClientKey", "")

    ' Look and feel
    Public gCurrentLookAndFeel As String = "WXI Darkness"
    Public gFolderDialogStyle As FolderBrowserDialogStyle
    Public gSkinColorText As Color = SystemColors.ControlText
    Public gSkinColorTextDisabled As Color = SystemColors.GrayText
    Public gSkinColorHighlight As Color = SystemColors.HighlightText
    Public gSkinColorBack As Color = SystemColors.Control
    Public gSkinColorBackHighlight As Color = SystemColors.Highlight

    ' Tagging
    Public gUsePropercaseTags As Boolean
    Public gUseRestrictedWordProperCase As Boolean
    Public gProperCaseWordExemptions As String = ""
    Public gListOfPropercaseExemptions As String() = {}
    Public gDictionaryOfPropercaseExemptions As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public gCellUpdateFromTagEditorMode As String = ""
    Public gBetaReleaseOptIn As Boolean

    ' MusicBrainz / fanart.tv searches
    Public gCancelWebSearch As Boolean
    Public gShowOnlyFirstGenre As Boolean
    Public gUseFirstReleaseYear As Boolean

    ' Audio extraction
    Public gUse16BitForDDPlus As Boolean
    Public gExtAudioOutputFolderUseSource As Boolean = True
    Public gExtAudioSubFolderDefinition As String = "{ARTIST NAME} - {ALBUM NAME} {YEAR}"

    ' Channel volume, DR and channel player
    Public gVolumeBackupLocation As String = ""
    Public gSaveChannelLevelsToDRFile As Boolean
    Public gCorrcetedDR As Boolean
    Public gApplyVolumeLimiter As Boolean
    Public gLimiterMode As Integer
    Public gLimiterUserTarget As Decimal
    Public gReadFlacFile As Boolean
    Public gUseWindowsDefaultTempFolder As Boolean = True
    Public gTempFolderName As String = ""
    Public gDisplayWavProcessingTime As Boolean
    Public gPlayer As clsFfplayPlayer
    Public gChannelPlayerRouteMono As Boolean
    Public gLastChannelPlayProcessName As String = "ffplay"

    Private Function ReadSetting(pKey As String, pDefault As String) As String
        Try
            Return ConfigurationManager.GetConfigurationManager(Application.ProductName).Read(pKey, pDefault)
        Catch ex As Exception
            Return pDefault
        End Try
    End Function

    ''' <summary>A web address setting; the default is a path on the web service (setting "WebServiceURL", default http://127.0.0.1:8765/).</summary>
    Private Function ReadWebSetting(pKey As String, pDefaultPath As String) As String
        Dim lBase As String = ReadSetting("WebServiceURL", "http://127.0.0.1:8765/")
        If Not lBase.EndsWith("/") Then lBase &= "/"
        Return ReadSetting(pKey, lBase & pDefaultPath)
    End Function

    ''' <summary>The exemption words (separated by spaces) as an array.</summary>
    Public Function MakePropercaseExemptionsWordArray(pWords As String) As String()
        Return GetString(pWords).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>Fills gDictionaryOfPropercaseExemptions: each exemption word (any case) maps to its lower-case form.</summary>
    Public Sub MakeDictionaryOfPropercaseExemptions(pWords As String)
        gDictionaryOfPropercaseExemptions.Clear()
        For Each lWord In MakePropercaseExemptionsWordArray(pWords)
            gDictionaryOfPropercaseExemptions(lWord) = lWord.ToLower
        Next
    End Sub

    ''' <summary>The audio streams MediaInfo reports in the file, numbered from 0; Nothing when the file cannot be read.</summary>
    Public Function GetMediaAudioStreamInfo(pFileName As String) As List(Of clsAudioStream)
        Try
            Using MI As New MediaInfo(pFileName)
                Dim lStreams As New List(Of clsAudioStream)
                Dim lVideoCount As Integer = GetInt(MI.Get_(StreamKind.General, 0, "VideoCount", InfoKind.Text, InfoKind.Name))
                For i As Integer = 0 To GetInt(MI.Get_(StreamKind.General, 0, "AudioCount", InfoKind.Text, InfoKind.Name)) - 1
                    Dim lStream As New clsAudioStream With {
                        .StreamNo = i,
                        .VideoCount = lVideoCount,
                        .Format = MI.Get_(StreamKind.Audio, i, "Format", InfoKind.Text, InfoKind.Name),
                        .FormatProfile = MI.Get_(StreamKind.Audio, i, "Format_Profile", InfoKind.Text, InfoKind.Name),
                        .BitDepth = MI.Get_(StreamKind.Audio, i, "BitDepth", InfoKind.Text, InfoKind.Name),
                        .SamplingRate = MI.Get_(StreamKind.Audio, i, "SamplingRate", InfoKind.Text, InfoKind.Name),
                        .Channels = MI.Get_(StreamKind.Audio, i, "Channel(s)", InfoKind.Text, InfoKind.Name),
                        .ChannelPositions = MI.Get_(StreamKind.Audio, i, "ChannelPositions", InfoKind.Text, InfoKind.Name),
                        .CompressionMode = MI.Get_(StreamKind.Audio, i, "Compression_Mode", InfoKind.Text, InfoKind.Name),
                        .EncodingCode = MI.Get_(StreamKind.Audio, i, "CodecID", InfoKind.Text, InfoKind.Name)}
                    lStream.StreamInfo = String.Join(" ", {lStream.Format, lStream.FormatProfile, lStream.Channels & "Ch",
                        If(lStream.BitDepth = "", ConvertTokHz(lStream.SamplingRate), lStream.BitDepth & "/" & ConvertTokHz(lStream.SamplingRate)),
                        lStream.CompressionMode}.Where(Function(s) s.Trim <> ""))
                    If MI.Get_(StreamKind.Audio, i, "Default", InfoKind.Text, InfoKind.Name) = "Yes" Then lStream.StreamInfo &= " (Default)"
                    lStreams.Add(lStream)
                Next
                Return lStreams
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>A message box that closes itself after pMilliSeconds (or on OK).</summary>
    Public Sub ShowAutoCloseMessageBox(pMessage As String, Optional pMilliSeconds As Integer = 5000)
        Using lForm As New Form With {.Text = Application.ProductName, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen,
                                      .MinimizeBox = False, .MaximizeBox = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink, .Padding = New Padding(12)}
            Dim lLayout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Dock = DockStyle.Fill}
            Dim lOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Right}
            lLayout.Controls.Add(New Label With {.Text = pMessage, .AutoSize = True, .MaximumSize = New Size(600, 0)})
            lLayout.Controls.Add(lOK)
            lForm.Controls.Add(lLayout)
            lForm.AcceptButton = lOK
            Using lTimer As New Timer With {.Interval = Math.Max(1, pMilliSeconds)}
                AddHandler lTimer.Tick, Sub() lForm.Close()
                lTimer.Start()
                lForm.ShowDialog()
            End Using
        End Using
    End Sub

End Module

''' <summary>Members newer than Mono 6.8 that the program calls, as extension methods.</summary>
Module modNewerApis

    ''' <summary>Mono's WinForms has no DeviceDpi: the control's horizontal DPI.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function DeviceDpi(pControl As Control) As Integer
        Try
            Using g As Graphics = pControl.CreateGraphics
                Return CInt(g.DpiX)
            End Using
        Catch ex As Exception
            Return 96
        End Try
    End Function

    ''' <summary>.NET 7's TimeSpan.Microseconds: the microseconds part (0-999).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function Microseconds(pTime As TimeSpan) As Integer
        Return CInt((pTime.Ticks Mod TimeSpan.TicksPerMillisecond) \ 10)
    End Function

    ''' <summary>.NET 6's Enumerable.ExceptBy: the items of pFirst whose key is not in pSecond.</summary>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function ExceptBy(Of TSource, TKey)(pFirst As IEnumerable(Of TSource), pSecond As IEnumerable(Of TKey), pKeySelector As Func(Of TSource, TKey), Optional pComparer As IEqualityComparer(Of TKey) = Nothing) As IEnumerable(Of TSource)
        Dim lKeys As New HashSet(Of TKey)(pSecond, pComparer)
        For Each lItem In pFirst
            If lKeys.Add(pKeySelector(lItem)) Then Yield lItem
        Next
    End Function

    ''' <summary>.NET Core 3's FileInfo.MoveTo(destination, overwrite).</summary>
    <Runtime.CompilerServices.Extension>
    Public Sub MoveTo(pFile As IO.FileInfo, pDestFileName As String, pOverwrite As Boolean)
        If pOverwrite AndAlso IO.File.Exists(pDestFileName) Then IO.File.Delete(pDestFileName)
        pFile.MoveTo(pDestFileName)
    End Sub

End Module
