' Partial form code that lets the user pick one remix operation from a set of checkboxes, collect
' media files in a grid, and run per-file conversions and tagging. Each Do* wrapper creates its
' own clsConversion and passes it the file name and the shared _BackUpParentFolder, along with any
' option fields the checkbox handlers have stored. Most checkbox handlers keep one operation
' ticked through ResetOtherCheckboxes and then call btnClear_Click to empty the file list. In
' expert mode, several handlers untick only the options that conflict and return before the list
' is cleared, so options can be combined. The stop button and form closing both set
' mStopProcessing, and the stop button also cancels cncl.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports TaggingApp.IsolatedStorage

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    'ONLY TAGS MP3 - which it doesn't do yet

    'to stop duplciates in the SURR to STEREO remix

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Returning here on an empty grid also skips the label refresh, so the count text keeps
        ' whatever it last showed.
        If GridView1.DataRowCount = 0 Then Exit Sub
        Try
            ' Clearing the bound table and then refreshing the view makes DataRowCount report the
            ' new count. If either step throws, the error is ignored and the count test below
            ' decides what happens next.
            mdtSources.Clear()
            GridView1.RefreshData()
        Catch ex As Exception
        End Try
        ' Only a grid that is really empty disables the buttons and forgets the processed folders.
        ' A failed clear leaves these untouched.
        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnConvert.Enabled = False
            _FoldersProcessed.Clear()
        End If
        ' With nothing left the label reads "0 files to convert".
        Label1.Text = CStr(GridView1.DataRowCount) & " files to convert"
    End Sub

    ''' <summary>
    ''' The input channel list is set on the instance before the call. The last argument is True
    ''' only when more than 8 output channels were chosen: 10 gives True, while 8 or fewer gives
    ''' False. DoEvents then lets the form handle pending messages between files.
    ''' </summary>
    Private Sub DoUserDefinedRemix(pFileName As String, pRemixChannels As String)

        ' A new instance is made for every file, so no conversion state carries over from one call
        ' to the next.
        Dim lclConversion As New clsConversion
        lclConversion.UserDefinedInputChannelsList = _UserDefinedInputChannelsList
        If _UserDefinedRemixNoOfOututChannels > 8 Then
            lclConversion.DoUserDefinedRemix(pFileName, _BackUpParentFolder, pRemixChannels, True)
        Else
            lclConversion.DoUserDefinedRemix(pFileName, _BackUpParentFolder, pRemixChannels, False)
        End If
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' This wrapper and the simple ones after it pass only the file and the backup parent folder,
    ''' so they depend on nothing the option handlers store.
    ''' </summary>
    Private Sub DoAddSilentChannelToQuad(pFileName As String)

        Dim lclConversion As New clsConversion
        lclConversion.DoAddSilentChannelToQuad(pFileName, _BackUpParentFolder)

    End Sub
    Private Sub DoAddSilentCandLFEToQuad(pFileName As String)

        Dim lclConversion As New clsConversion
        lclConversion.DoAddSilentCandLFEToQuad(pFileName, _BackUpParentFolder)

    End Sub
    Private Sub DoAddSilentCTo5CHfile(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoAddSilentCTo5CHfile(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoAddSilentLFETo5CHfile(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoAddSilentLFETo5CHfile(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoRemoveCentreChannel(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoDoRemoveCentreChannel(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoRemoveCentreAndSubChannels(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoRemoveCentreAndSubChannels(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoRemixTo5pt1From7pt1(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.RemixTo5pt1From7pt1(pFileName, _BackUpParentFolder)
    End Sub
    ''' <summary>
    ''' The rate and bit strings come straight from the caller, and no range checks are made here.
    ''' </summary>
    Private Sub DoRemixMCHtoStereo(pFileName As String, pChannels As String, pOutputSamplingingRate As String, pOutputBits As String)
        Dim lclConversion As New clsConversion
        lclConversion.RemixMCHtoStereo(pFileName, pChannels, pOutputSamplingingRate, pOutputBits, _BackUpParentFolder)
    End Sub

    Private Sub DoRefreshSilentCentre(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoDoRefreshSilentCentre(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoRefreshSilentCentreAndLFE(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DDoRefreshSilentCentreAndLFE(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoMoveQuadChannelsToRear(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.MoveQuadChannelsToRear(pFileName, _BackUpParentFolder)
    End Sub
    Private Sub DoUpdateChannelMap(pFileName As String, pChannelLayout As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoUpdateChannelMap(pFileName, _BackUpParentFolder, pChannelLayout)
    End Sub
    ''' <summary>
    ''' This wrapper and the user-defined remix are the only ones here that pump messages with
    ''' DoEvents after the call.
    ''' </summary>
    Private Sub DoConvertDTSFLACtoPCMFLAC(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoConvertDTSFLACtoPCMFLAC(pFileName, _BackUpParentFolder)
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub DoRemixPenteo41Channels(pFileName As String)
        Dim lclConversion As New clsConversion
        lclConversion.DoRemix4pt1for6ch(pFileName, _BackUpParentFolder)
    End Sub
    ''' <summary>
    ''' The instance is kept in the _ChainedConversion field rather than a local, so other form code
    ''' can still reach it after this call returns.
    ''' </summary>
    Private Sub DoDoSpecialRemixResampleReencode(pFileName As String, pInputSamplingingRate As String, pOutputSamplingingRate As String, pInputChannels As String, pCompression As Integer)
        _ChainedConversion = New clsConversion
        _ChainedConversion.DoSpecialRemixResampleReencode(pFileName, _BackUpParentFolder, pInputSamplingingRate, pOutputSamplingingRate, pInputChannels, pCompression)
    End Sub
    ''' <summary>
    ''' OutputFileName is ByRef and is handed to both branches together with the
    ''' _ChannelsSelectedToInvert selection.
    ''' </summary>
    Private Sub DoInvertPhase(pFileName As String, ByRef OutputFileName As String)
        Dim lclConversion As New clsConversion
        ' The test is on the lowercased file extension only, so a folder name does not select the
        ' DSF routine.
        If Path.GetExtension(pFileName).ToLower <> ".dsf" Then
            lclConversion.InvertChannelPhase(pFileName, _BackUpParentFolder, OutputFileName, _ChannelsSelectedToInvert)
        Else
            lclConversion.InvertChannelPhaseForDSF(pFileName, _BackUpParentFolder, OutputFileName, _ChannelsSelectedToInvert)
        End If
    End Sub
    ''' <summary>
    ''' The button is disabled so a second click can't repeat the request. The flag covers code that
    ''' polls mStopProcessing, and cncl.Cancel covers code that watches its token. The label event
    ''' shows that stopping has been asked for but is not yet done.
    ''' </summary>
    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        mStopProcessing = True
        btnStop.Enabled = False
        cncl.Cancel()
        RaiseEvent UpdateLabel1("Cancellation pending...")
    End Sub

    ''' <summary>
    ''' The definition dialog is shown modally and disposed once it closes. Unlike the user-defined
    ''' checkbox handler, this one reads no values back from the dialog.
    ''' </summary>
    Private Sub btnRemixDefs_Click(sender As System.Object, e As System.EventArgs)
        Dim frmRemix As New frmRemixDef
        frmRemix.ShowDialog()
        frmRemix.Dispose()
    End Sub
    ''' <summary>
    ''' Writes tags through TagLib. Empty optional comment and genre values still overwrite the
    ''' existing comment and genre.
    ''' </summary>
    Private Sub TagMediaFile(pMediaFileFullName As String, pTrack As Integer, pAlbumArtist As String, pAlbumName As String, pArtistName As String, pSongTitle As String, pYear As String, Optional pComment As String = "", Optional pGenre As String = "", Optional pTagAlbumArt As Boolean = False)
#Disable Warning BC42016 ' Conversion from ulong to uint may cause numeric truncation.
        Dim AlbumCover As Boolean = False

        Dim fi As New FileInfo(pMediaFileFullName)
        Dim DirPath As String = fi.Directory.FullName
        If pTagAlbumArt = True Then
            ' Or evaluates both File.Exists calls, and the result is true if either cover.jpg or
            ' folder.jpg is in the media file's folder.
            AlbumCover = File.Exists(Path.Combine(DirPath, "folder.jpg")) Or File.Exists(Path.Combine(DirPath, "cover.jpg"))
        End If
        ' A year string of exactly four characters goes straight to GetInt. Any other string is
        ' passed to GetYearFromString, and its result is used only when that is four characters
        ' long. Any exception, including a Nothing pYear failing on .Length, leaves lYear at 0.
        Dim lYear As Integer = 0
        Dim lStringYear As String
        Try
            If pYear.Length = 4 Then
                lYear = GetInt(pYear)
            Else
                lStringYear = GetYearFromString(pYear)
                If lStringYear.Length = 4 Then
                    lYear = GetInt(lStringYear)
                End If
            End If
        Catch ex As Exception

        End Try

        ' Using disposes the TagLib file even if Save throws.
        Using tFile As TagLib.File = TagLib.File.Create(pMediaFileFullName)
            ' Nothing is written when the album, artist and title are all empty. An album artist
            ' on its own does not trigger a save.
            If pAlbumName <> "" Or pArtistName <> "" Or pSongTitle <> "" Then
                tFile.Tag.AlbumArtists = {pAlbumArtist}
                tFile.Tag.Album = pAlbumName

                ' A zero year, from parsing that failed or gave no four-character result, leaves
                ' the file's existing year unchanged.
                If lYear > 0 Then
                    tFile.Tag.Year = lYear
                End If
                tFile.Tag.Comment = pComment
                tFile.Tag.Track = pTrack
                tFile.Tag.Performers = {pArtistName}
                tFile.Tag.Title = pSongTitle

                ' With the default pGenre this becomes a one-element array holding an empty
                ' string.
                tFile.Tag.Genres = {pGenre}
                tFile.Save()
            End If
        End Using
#Enable Warning BC42016 ' Conversion from ulong to uint may cause numeric truncation.

    End Sub

    'remove checked state for other checkboxes
    Private Sub ResetOtherCheckboxes(pCheckBoxName As String)
        ' Only direct children of the form are scanned, so CheckEdits inside panels or groups are
        ' not reached. Unticking a box raises its own CheckedChanged handler, which in turn clears
        ' the file list.
        For Each Ctrl As Control In Me.Controls
            If TypeOf (Ctrl) Is CheckEdit And Ctrl.Name <> pCheckBoxName Then
                DirectCast(Ctrl, CheckEdit).Checked = False
            End If
        Next
    End Sub

#Region "Questionable code"
    ''' <summary>
    ''' Switching phase inversion on or off swaps the accepted media type list between one without
    ''' DSF and the full list. The file list is cleared on every change, so files added under the
    ''' previous list are dropped.
    ''' </summary>
    Private Sub chkInvertChannelPhase_CheckedChanged(sender As Object, e As EventArgs) Handles chkInvertChannelPhase.CheckedChanged
        If chkInvertChannelPhase.Checked Then
            ResetOtherCheckboxes(chkInvertChannelPhase.Name)
            chkComboChannels.Enabled = True
            'don't allow DSF file
            mSupportedTaggingFileMediaTypes = mSupportedTaggingFileMediaTypesNODSF
        Else
            chkComboChannels.Enabled = False
            mSupportedTaggingFileMediaTypes = mSupportedTaggingFileMediaTypesALL
        End If
        ' The clear handler never reads sender or e, so Nothing is fine here.
        btnClear_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' In expert mode this option may be combined with others. Only the two conflicting boxes are
    ''' unticked, and the file list is kept.
    ''' </summary>
    Private Sub chkAddSilentChannelToQuad_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSilentChannelToQuad.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkAddSilentChannelToQuad.Checked = True Then
                chkAddSilentCandLFEtoQuad.Checked = False
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If
        If chkAddSilentChannelToQuad.Checked = True Then
            ResetOtherCheckboxes(chkAddSilentChannelToQuad.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The resample controls follow this box whether it is ticked or not. This handler has no
    ''' expert-mode branch.
    ''' </summary>
    Private Sub chkRemixMCHtoStereo_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemixMCHtoStereo.CheckedChanged
        lblResampleTo.Enabled = chkRemixMCHtoStereo.Checked
        ceReampleRate.Enabled = chkRemixMCHtoStereo.Checked
        ceResampleBits.Enabled = chkRemixMCHtoStereo.Checked
        If chkRemixMCHtoStereo.Checked = True Then
            ResetOtherCheckboxes(chkRemixMCHtoStereo.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkAddSilentCandLFEQuad_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSilentCandLFEtoQuad.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkAddSilentCandLFEtoQuad.Checked = True Then
                chkAddSilentChannelToQuad.Checked = False
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If
        If chkAddSilentCandLFEtoQuad.Checked = True Then
            ResetOtherCheckboxes(chkAddSilentCandLFEtoQuad.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' In expert mode this box can't stay ticked. Ticking it unticks it at once, which re-enters
    ''' the handler with Checked False and returns.
    ''' </summary>
    Private Sub ChkRemixUserDefined_CheckedChanged(sender As Object, e As EventArgs) Handles ChkRemixUserDefined.CheckedChanged
        If _EXPERT_MODE = True Then
            If ChkRemixUserDefined.Checked Then
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If
        If ChkRemixUserDefined.Checked = True Then
            ResetOtherCheckboxes(ChkRemixUserDefined.Name)

            ' The dialog's results are copied into the form fields that DoUserDefinedRemix reads
            ' later, so a new dialog run replaces the previous definition.
            Dim frmRemix As New frmRemixDef
            frmRemix.ShowDialog()
            _UserDefinedRemixNoOfInputChannels = frmRemix.UserDefinedRemixNoOfInputChannels
            _UserDefinedRemixChannelsList = frmRemix.RemixChannelsList
            _UserDefinedRemixName = frmRemix.RemixLayoutName
            _UserDefinedRemixNoOfOututChannels = frmRemix.RemixNoOfOutputChannels

            _UserDefinedInputChannelsList = frmRemix.RemixInputChannelsList
            frmRemix.Dispose()

            ' For example, 6 input channels and the layout name "Stereo" give "Remix (User Def.6ch
            ' to Stereo)". Zero or fewer input channels mark the option as not set.
            If _UserDefinedRemixNoOfInputChannels > 0 Then
                ChkRemixUserDefined.Text = "Remix (User Def." & CStr(_UserDefinedRemixNoOfInputChannels) & "ch to " & _UserDefinedRemixName & ")"
            Else
                ChkRemixUserDefined.Text = "Remix (User Defined) [Not set]"
            End If
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkRemix7pt1To5pt1_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemix7pt1To5pt1.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkRemix7pt1To5pt1.Checked = True Then
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If

        If chkRemix7pt1To5pt1.Checked = True Then
            ResetOtherCheckboxes(chkRemix7pt1To5pt1.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkRemoveSilentCentreChannel_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveSilentCentreChannel.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkRemoveSilentCentreChannel.Checked = True Then
                chkAddSilentChannelToQuad.Checked = False
                chkAddSilentLFEto5chFile.Checked = False
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If
        If chkRemoveSilentCentreChannel.Checked = True Then
            ResetOtherCheckboxes(chkRemoveSilentCentreChannel.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkRemoveCentreAndSubChannels_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemoveCentreAndSubChannels.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkRemoveCentreAndSubChannels.Checked Then
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If
        If chkRemoveCentreAndSubChannels.Checked = True Then
            ResetOtherCheckboxes(chkRemoveCentreAndSubChannels.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkAddSilentCto5chFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSilentCto5chFile.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkAddSilentCto5chFile.Checked = True Then
                chkAddSilentLFEto5chFile.Checked = False
                chkRemoveSilentCentreChannel.Checked = False
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If

        If chkAddSilentCto5chFile.Checked = True Then
            ResetOtherCheckboxes(chkAddSilentCto5chFile.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkAddSilentLFEto5chFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSilentLFEto5chFile.CheckedChanged
        If _EXPERT_MODE = True Then
            If chkAddSilentLFEto5chFile.Checked = True Then
                chkAddSilentCto5chFile.Checked = False
                chkRemoveSilentCentreChannel.Checked = False
                ChkRemixUserDefined.Checked = False
            End If
            Exit Sub
        End If

        If chkAddSilentLFEto5chFile.Checked = True Then
            ResetOtherCheckboxes(chkAddSilentLFEto5chFile.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' In expert mode this handler does nothing. Turning expert mode on also disables the box.
    ''' </summary>
    Private Sub chkRefreshSilentChannels_CheckedChanged(sender As Object, e As EventArgs) Handles chkRefreshSilentChannels.CheckedChanged
        If _EXPERT_MODE = True Then
            Exit Sub
        End If
        If chkRefreshSilentChannels.Checked = True Then
            ResetOtherCheckboxes(chkRefreshSilentChannels.Name)
        End If
        btnClear_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' This option has no expert-mode branch. Enabling expert mode unticks it directly instead.
    ''' </summary>
    Private Sub btnConvertDTSFLACtoPCMFLAC_CheckedChanged(sender As Object, e As EventArgs) Handles chkConvertDTSFLACtoPCMFLAC.CheckedChanged
        If chkConvertDTSFLACtoPCMFLAC.Checked = True Then
            ResetOtherCheckboxes(chkConvertDTSFLACtoPCMFLAC.Name)
        End If
        btnClear_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Unlike the other options, ticking or unticking this box does not clear the file list. It
    ''' only turns its resample and compression controls on or off.
    ''' </summary>
    Private Sub chkRemixSpecial_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemixSpecial.CheckedChanged
        If chkRemixSpecial.Checked = True Then
            EnableDisablecRemixSpecialControls(True)
            ResetOtherCheckboxes(chkRemixSpecial.Name)
        Else
            EnableDisablecRemixSpecialControls(False)
        End If
    End Sub

    ''' <summary>
    ''' _UsesEAC3 tracks the box on every change and is later read by
    ''' EnableDisablecRemixSpecialControls. The compression choice is disabled while E-AC3 is
    ''' ticked.
    ''' </summary>
    Private Sub chkUseEAC3_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseEAC3.CheckedChanged
        _UsesEAC3 = chkUseEAC3.Checked
        If chkUseEAC3.Checked = True Then
            lblCompression.Enabled = False
            cboCompression.Enabled = False
        Else
            lblCompression.Enabled = True
            cboCompression.Enabled = True
        End If
    End Sub
    Private Sub EnableDisablecRemixSpecialControls(pEnable As Boolean)
        lblResample.Enabled = pEnable
        cboResampleRate.Enabled = pEnable
        lblCompression.Enabled = pEnable
        cboCompression.Enabled = pEnable
        chkUseEAC3.Enabled = pEnable
        ' _UsesEAC3 overrides pEnable. Compression stays disabled and the E-AC3 box stays enabled
        ' even when the special remix is turned off. The field follows chkUseEAC3.Checked and is
        ' updated whenever the box is ticked or unticked.
        If _UsesEAC3 = True Then
            lblCompression.Enabled = False
            cboCompression.Enabled = False
            chkUseEAC3.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' When turned on, the special-remix and DTS conversion boxes are unticked. The explicit
    ''' EnableDisablecRemixSpecialControls(False) also covers the case where the special box was
    ''' already unticked, because then no CheckedChanged event fires.
    ''' </summary>
    Private Sub chkExpertMode_CheckedChanged(sender As Object, e As EventArgs) Handles chkExpertMode.CheckedChanged
        If chkExpertMode.Checked = True Then
            XtraMessageBox.Show("WARNING: By turning on 'Export Mode' you could remix incorrectly." & vbCrLf & "Please ensure you know what you are doing! Backup you files first or don't use 'Overwrite'")
            _EXPERT_MODE = True
            chkRefreshSilentChannels.Enabled = False
            chkRemixSpecial.Enabled = False
            chkRemixSpecial.Checked = False
            EnableDisablecRemixSpecialControls(False)
            chkConvertDTSFLACtoPCMFLAC.Checked = False
        Else
            ' The flag is cleared before ResetOtherCheckboxes runs, so each box it unticks takes
            ' its normal non-expert path, and that path clears the file list.
            _EXPERT_MODE = False
            ResetOtherCheckboxes(chkExpertMode.Name)
            chkRefreshSilentChannels.Enabled = True
            chkRemixSpecial.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This handler and the channel-move handlers below keep the option exclusive in every mode and
    ''' clear the list on each change.
    ''' </summary>
    Private Sub chkRemixPenteo_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemixPenteo.CheckedChanged
        If chkRemixPenteo.Checked = True Then
            ResetOtherCheckboxes(chkRemixPenteo.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkMoveQuadRears_CheckedChanged(sender As Object, e As EventArgs) Handles chkMoveQuadRears.CheckedChanged
        If chkMoveQuadRears.Checked = True Then
            ResetOtherCheckboxes(chkMoveQuadRears.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkQuadBackToSLSR_CheckedChanged(sender As Object, e As EventArgs) Handles chkQuadBackToSLSR.CheckedChanged
        If chkQuadBackToSLSR.Checked = True Then
            ResetOtherCheckboxes(chkQuadBackToSLSR.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chkQuadSidesToBLBR_CheckedChanged(sender As Object, e As EventArgs) Handles chkQuadSidesToBLBR.CheckedChanged
        If chkQuadSidesToBLBR.Checked = True Then
            ResetOtherCheckboxes(chkQuadSidesToBLBR.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chk5pt1BackToSLSR_CheckedChanged(sender As Object, e As EventArgs) Handles chk5pt1BackToSLSR.CheckedChanged
        If chk5pt1BackToSLSR.Checked = True Then
            ResetOtherCheckboxes(chk5pt1BackToSLSR.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub

    Private Sub chk5pt1SidesToBLBR_CheckedChanged(sender As Object, e As EventArgs) Handles chk5pt1SidesToBLBR.CheckedChanged
        If chk5pt1SidesToBLBR.Checked = True Then
            ResetOtherCheckboxes(chk5pt1SidesToBLBR.Name)
        End If
        btnClear_Click(Nothing, Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Sets the shared stop flag. Closing itself is not cancelled here.
    ''' </summary>
    Private Sub frmRemixAudio_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        mStopProcessing = True
    End Sub

    ''' <summary>
    ''' The picker opens at the last output folder if that folder still exists. On OK the full path
    ''' is shown, and it is stored and persisted under the LastRemixOutputFolder key so later
    ''' sessions can reuse it. Any exception is reported in a message box instead of being raised.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click

        Try

            XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
            If _LastOutputFolder <> "" AndAlso Directory.Exists(_LastOutputFolder) Then XtraFolderBrowserDialog1.SelectedPath = _LastOutputFolder

            If XtraFolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Dim dirSelected As New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
                _LastOutputFolder = dirSelected.FullName
                txtDestination.Text = _LastOutputFolder
                ConfigManager.Write("LastRemixOutputFolder", _LastOutputFolder)
                ConfigManager.Persist()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    Private Sub grid_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragOver
        ' Only file-drop data sets an effect. For any other data, Effect is left as it was.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = System.Windows.Forms.DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' A drag starts only once the left button is held and the pointer leaves a DragSize rectangle
    ''' centred on the stored hit point. For example, with a 4x4 drag size and a hit at (100,50),
    ''' the rectangle covers x 98 to 101, so moving to x 103 starts the drag.
    ''' </summary>
    Private Sub gridView1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridView1.MouseMove

        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If e.Button = MouseButtons.Left AndAlso downHitInfo Is Nothing = False Then
            'show dragging icon
            Dim dragSize As Size = SystemInformation.DragSize
            Dim dragRect As New Rectangle(New Point(downHitInfo.HitPoint.X - dragSize.Width / 2, downHitInfo.HitPoint.Y - dragSize.Height / 2), dragSize)
            If Not dragRect.Contains(New Point(e.X, e.Y)) Then
                ' DoDragDrop blocks until the drop ends. Clearing downHitInfo afterwards means one
                ' button press can start only one drag.
                view.GridControl.DoDragDrop(downHitInfo, System.Windows.Forms.DragDropEffects.All)
                downHitInfo = Nothing
            End If
        End If

    End Sub
End Class
