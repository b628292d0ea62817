' Manages the encode queue and the checks around it. It finds and remembers the Dolby encoder
' folder, accepting it only when it holds a license file. It collects audio files from a file
' dialog, a folder browser or MLP folders, reads their properties with MediaInfo and adds rows to
' mdtFiles, then turns the grid buttons on or off by row count. Other helpers check the layout
' combo and DEE settings against the queued rows, build an output name suffix, rewrite a metadata
' template and run ffmpeg. _LastFolderSelected and _DolbyEncoderFolder are saved through
' ConfigManager, and _ListOfFilesAddedInThisSession blocks re-adding a name.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports PriraVan.IsolatedStorage

Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Returns True when a usable dee.exe folder is known. It prompts when the stored folder is
    ''' blank or lacks dee.exe, or when pForceBrowseDialog is set. A picked folder is kept only if
    ''' it also holds a .lic file, and is then written to ConfigManager and persisted so later runs
    ''' skip the prompt. Any unexpected exception is shown and yields False.
    ''' </summary>
    Private Function GetDDEFileLocation(Optional pForceBrowseDialog As Boolean = False) As Boolean
        ' This flag is set True when the location must be asked for: a blank folder, dee.exe
        ' absent, or the existence check throwing.
        Dim lDeeExeFileExists = False

        Try
            'first check we haven't yet stored the location of the dee.exe file

            If _DolbyEncoderFolder = "" Then 'if it is blank, always force the browse dialog to show to get the location 
                lDeeExeFileExists = True
            Else
                Try
                    If System.IO.File.Exists(System.IO.Path.Combine(_DolbyEncoderFolder, "dee.exe")) = False Then
                        lDeeExeFileExists = True
                    Else
                        lDeeExeFileExists = False
                    End If
                Catch ex As Exception
                    lDeeExeFileExists = True 'if we didnt manage to find the file we should force the browase dialog to show
                End Try
            End If

            ' With pForceBrowseDialog the prompt opens even for a valid folder, and the
            ' information message is shown only when the prompt was not forced.
            If lDeeExeFileExists = True Or pForceBrowseDialog = True Then
                If pForceBrowseDialog = False Then XtraMessageBox.Show("You must Set the location of the Dolby Encoder Engine (dee.exe) file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' XtraAddFilesDialog is the same dialog the add-files button uses, so title,
                ' single selection and a filter matching only dee.exe are set here, and the filter
                ' is cleared again on each exit path below.
                XtraAddFilesDialog.Title = "Please select your Dee.exe file"
                XtraAddFilesDialog.Multiselect = False
                XtraAddFilesDialog.Filter = "dee.exe|dee.exe"

                If XtraAddFilesDialog.ShowDialog(Me) = DialogResult.OK Then
                    Dim lOpenFolder As New IO.FileInfo(XtraAddFilesDialog.FileName)

                    'now validate that the license file has been copied into this dolby encoder engine folder before we proceed
                    _DolbyEncoderFolder = lOpenFolder.DirectoryName

                    ' The folder is assigned before the license check and reset to blank on
                    ' failure, so the next call prompts again instead of keeping a folder without
                    ' a license.
                    If IsThereALicenseFileInDeeFolder(_DolbyEncoderFolder) = False Then
                        XtraMessageBox.Show("No Dolby Encoder Engine license file ('.lic') in the Dolby Encoder Engine folder" & vbNewLine & "If you know where your DEE license file is, copy it to your DEE folder and run this again", "License File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        _DolbyEncoderFolder = ""
                        XtraAddFilesDialog.Filter = ""
                        Return False
                    End If

                    ' Persisting only after both checks pass means a saved DolbyEncoderFolder held
                    ' dee.exe and a .lic file when it was chosen.
                    ConfigManager.Write("DolbyEncoderFolder", _DolbyEncoderFolder)
                    ConfigManager.Persist()

                    XtraAddFilesDialog.Filter = ""
                    Return True
                Else
                    ' Cancelling the dialog counts as failure: an error is shown and False
                    ' returned, leaving _DolbyEncoderFolder as it was.
                    XtraAddFilesDialog.Filter = ""
                    XtraMessageBox.Show("You must Set the location Of the Dolby Encoder Engine (Dee.exe) file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Return False
                End If

            Else
                Return True
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' True when the folder holds at least one file matching *.lic; a missing or unreadable folder
    ''' throws inside the Try and yields False. The ordering before Count does not change the
    ''' result.
    ''' </summary>
    Private Function IsThereALicenseFileInDeeFolder(pDolbyEncoderFolder As String) As Boolean
        Try
            Dim lDeeFolder As New System.IO.DirectoryInfo(pDolbyEncoderFolder)
            Dim lLicenseFiles As System.IO.FileInfo() = lDeeFolder.GetFiles("*.lic")

            If lLicenseFiles.OrderBy(Function(x) x.Name).Count > 0 Then
                Return True
            End If

            Return False
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Lets the user pick several folders and imports supported files from each. The dialog starts
    ''' in the last used folder if it still exists, and a SelectedPath the dialog rejects is
    ''' ignored.
    ''' </summary>
    Private Sub btnAddFolderFiles_Click(sender As Object, e As EventArgs) Handles btnAddFolderFiles.Click
        XtraFolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)

        If _LastFolderSelected <> "" Then
            If System.IO.Directory.Exists(_LastFolderSelected) Then
                Try
                    XtraFolderBrowserDialog1.SelectedPath = _LastFolderSelected
                Catch
                End Try
            End If
        End If

        Try
            XtraFolderBrowserDialog1.Multiselect = True

            Dim result As DialogResult = XtraFolderBrowserDialog1.ShowDialog(Me)

            ' OK button was pressed.
            If result = DialogResult.OK Then

                ' _LastFolderSelected is overwritten per folder, so with folders A and B selected,
                ' B is what gets saved as LastConvertFolder.
                For Each lBrowseFolder As String In XtraFolderBrowserDialog1.SelectedPaths

                    Dim oDir As New System.IO.DirectoryInfo(lBrowseFolder)
                    _LastFolderSelected = oDir.FullName
                    ImportFolderFiles(oDir)

                Next

                ConfigManager.Write("LastConvertFolder", _LastFolderSelected)
                ConfigManager.Persist()
            End If

            ' Multiselect is reset so other uses of this folder dialog start in single selection;
            ' this line is skipped if an exception is thrown above.
            XtraFolderBrowserDialog1.Multiselect = False

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen audio files to the queue. The dialog filter only narrows the list;
    ''' mSupportedFileMediaTypesForProcessing decides what loads, compared on the lowercased
    ''' extension with its dot, e.g. "Mix.WAV" gives ".wav".
    ''' </summary>
    Private Sub btnAddFiles_Click(sender As Object, e As EventArgs) Handles btnAddFiles.Click
        _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)

        If _LastFolderSelected <> "" Then XtraAddFilesDialog.InitialDirectory = _LastFolderSelected

        XtraAddFilesDialog.Filter = "Audio Files (*.WAV,*.w64,*.wv,*.wavpack)|*.WAV;*.W64;*.WV;*.WAVPACK"
        XtraAddFilesDialog.Multiselect = True
        Dim lResult As DialogResult = XtraAddFilesDialog.ShowDialog
        If lResult = DialogResult.OK Then
            If XtraAddFilesDialog.FileNames.Count > 0 Then
                ' FileName is the first selected file, so its folder becomes the remembered
                ' LastConvertFolder.
                Dim oFile As New IO.FileInfo(XtraAddFilesDialog.FileName)
                _LastFolderSelected = oFile.DirectoryName
                ConfigManager.Write("LastConvertFolder", _LastFolderSelected)
                ConfigManager.Persist()

                For Each sfileInfo In XtraAddFilesDialog.FileNames
                    Dim lMusicFile As New IO.FileInfo(sfileInfo)
                    Dim lFileExtensionRequired As String = lMusicFile.Extension

                    If mSupportedFileMediaTypesForProcessing.Contains(lFileExtensionRequired.ToLower) Then LoadFileIntoGrid(lMusicFile)

                Next
                ResizeColumns()

                ' Buttons change only if at least one row reached the grid; files skipped for
                ' extension, duplicate name or channel count add nothing. The Create button is
                ' relabelled only once a channel layout is chosen.
                If GridView1.DataRowCount > 0 Then
                    GridView1.OptionsView.ColumnAutoWidth = True
                    btnClear.Enabled = True
                    btnRemove.Enabled = True

                    btnCreate.Enabled = True
                    btnConvertMLPFiles.Enabled = False

                    If cboChannelLayouts.Text.Trim <> "" Then btnCreate.Text = "Create Atmos Files"

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a folder's files in name order. Normal mode keeps files whose lowercased extension is
    ''' in mSupportedFileMediaTypesForProcessing and skips files without an extension. MLP mode
    ''' takes only *.mlp files and adds them without probing. Afterwards the buttons follow the
    ''' mode: MLP enables Convert MLP and labels Create "Convert", normal mode disables Convert MLP.
    ''' </summary>
    Private Sub ImportFolderFiles(pDirectory As IO.DirectoryInfo, Optional pImportMLPfiles As Boolean = False)
        Dim lFileExtensionRequired As String

        If pImportMLPfiles = False Then
            For Each fi In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
                lFileExtensionRequired = fi.Extension
                If lFileExtensionRequired <> "" AndAlso mSupportedFileMediaTypesForProcessing.Contains(lFileExtensionRequired.ToLower) Then LoadFileIntoGrid(fi)
            Next
        Else
            For Each oMLPFile As System.IO.FileInfo In pDirectory.GetFiles("*.mlp").OrderBy(Function(x) x.Name)
                LoadFileIntoGrid(oMLPFile, True)
            Next
        End If

        ResizeColumns()

        If GridView1.DataRowCount > 0 Then
            GridView1.OptionsView.ColumnAutoWidth = True
            btnClear.Enabled = True
            btnRemove.Enabled = True

            If pImportMLPfiles = True Then
                btnConvertMLPFiles.Enabled = True

                btnCreate.Enabled = True
                btnCreate.Text = "Convert"
            Else
                btnCreate.Enabled = True
                btnConvertMLPFiles.Enabled = False
                If cboChannelLayouts.Text.Trim <> "" Then btnCreate.Text = "Create Atmos Files"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds one file as a grid row unless its name was already added since the form opened. Names
    ''' are compared without the folder, so "a.wav" from two folders counts as a duplicate. The name
    ''' is recorded before the media check and stays recorded whether or not a row is added.
    ''' </summary>
    Private Sub LoadFileIntoGrid(MusicFile As IO.FileInfo, Optional pImportMLPfiles As Boolean = False)

        Dim lDuration As String = "0"
        Dim lFileName As String = MusicFile.Name
        Dim lSampleRate As String = ""
        Dim lChannelsString As String = ""
        Dim lBitDepth As String = ""

        Dim lADMBWF As Boolean
        Dim lAlreadyADD As Boolean = False

        If _ListOfFilesAddedInThisSession.Contains(lFileName) Then
            lAlreadyADD = True
        Else
            _ListOfFilesAddedInThisSession.Add(lFileName)
        End If

        If lAlreadyADD Then
            XtraMessageBox.Show("A file cannot be added more than once to the current Encode Queue" & vbNewLine & "Only files not previously added since opening the Encode dialog are accepted", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If pImportMLPfiles = False Then

            ' GetMediaInfo fills the ByRef strings and returns whether Atmos metadata was found,
            ' which is stored as ADMBWF.
            lADMBWF = GetMediaInfo(MusicFile, lBitDepth, lSampleRate, lChannelsString, lDuration)

            Dim lChannelCount As Double
            ' Only multichannel sources are queued: "6" parses to 6 and is added, while "2" or a
            ' non-numeric value is dropped without a message.
            If Double.TryParse(lChannelsString, lChannelCount) AndAlso lChannelCount > 2 Then
                AddRecordToGridView(lFileName, MusicFile.DirectoryName, lChannelsString, lSampleRate, lBitDepth, lDuration, lADMBWF)
            End If

        Else

            ' MLP files are not probed, so their row has blank channels, rate and bit depth,
            ' duration "0" and ADMBWF False.
            AddRecordToGridView(lFileName, MusicFile.DirectoryName, lChannelsString, lSampleRate, lBitDepth, lDuration, False)

        End If

    End Sub

    ''' <summary>
    ''' Appends a row to mdtFiles. The table must define FileName, Folder, Channels, Rate, BitDepth,
    ''' Duration and ADMBWF, or DataRow.Item throws.
    ''' </summary>
    Private Sub AddRecordToGridView(pMediaFileName As String, pFolder As String, pChannels As String, pSampleRate As String, pBitDepth As String, pDuration As String, pADMBWF As Boolean)
        Dim lNewTrack As DataRow = mdtFiles.NewRow
        lNewTrack.Item("FileName") = pMediaFileName
        lNewTrack.Item("Folder") = pFolder
        lNewTrack.Item("Channels") = pChannels
        lNewTrack.Item("Rate") = pSampleRate
        lNewTrack.Item("BitDepth") = pBitDepth
        lNewTrack.Item("Duration") = pDuration
        lNewTrack.Item("ADMBWF") = pADMBWF
        mdtFiles.Rows.Add(lNewTrack)
    End Sub

    ''' <summary>
    ''' Only file drops get an effect; any other data keeps the default None, so the grid refuses
    ''' it.
    ''' </summary>
    Private Sub grid_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragOver
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.All
        End If
    End Sub


    ''' <summary>
    ''' Starts a drag of downHitInfo once the left button has moved outside a box the size of
    ''' SystemInformation.DragSize, centred on the press point. With a 4x4 drag size and a press at
    ''' (100,50), the box spans x 98 to 101, so moving to x 102 starts the drag. downHitInfo is then
    ''' cleared, so one press starts at most one drag.
    ''' </summary>
    Private Sub gridView1_MouseMove(sender As Object, e As MouseEventArgs) Handles GridView1.MouseMove
        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(sender, DevExpress.XtraGrid.Views.Grid.GridView)

        If Not e.Button = MouseButtons.Left Then Return
        If downHitInfo Is Nothing Then Return
        Dim dragSize As Size = SystemInformation.DragSize
        Dim dragRect As New Rectangle(New Point(CInt(downHitInfo.HitPoint.X - dragSize.Width / 2), CInt(downHitInfo.HitPoint.Y - dragSize.Height / 2)), dragSize)

        If dragRect.Contains(New Point(e.X, e.Y)) Then Return
        view.GridControl.DoDragDrop(downHitInfo, DragDropEffects.All)
        downHitInfo = Nothing
    End Sub

    ''' <summary>
    ''' Reads bit depth, sample rate, channels, duration and the Dolby_Atmos_Metadata field of the
    ''' first audio stream through MediaInfo. It returns True only when that Atmos field is
    ''' non-empty. On error all ByRef outputs are blanked and a message is shown.
    ''' </summary>
    Private Function GetMediaInfo(pMusicFile As IO.FileInfo, ByRef pBitDepth As String, ByRef pSamplingRate As String, ByRef pChannels As String, ByRef pDuration As String) As Boolean
        Dim pDurationMS As Long = 0
        pBitDepth = ""
        pSamplingRate = ""
        pChannels = ""
        Dim lDolbyAtmosMetaData As String = ""

        Try
            Using MI As New MediaInfo(pMusicFile.FullName)

                pBitDepth = MI.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name)
                pSamplingRate = MI.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name)
                pChannels = MI.Get_(StreamKind.Audio, 0, "Channels", InfoKind.Text, InfoKind.Name)
                pDurationMS = GetInt(MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))
                lDolbyAtmosMetaData = GetString(MI.Get_(StreamKind.Audio, 0, "Dolby_Atmos_Metadata", InfoKind.Text, InfoKind.Name))

            End Using

            ' Duration is formatted as mm:ss.fff with hours folded into the minutes: 3,725,500 ms
            ' is 1 h 2 min 5.5 s and becomes "62:05.500".
            Dim oTimeSpan As TimeSpan = TimeSpan.FromMilliseconds(pDurationMS)
            Dim lhours As Integer = oTimeSpan.Hours

            If lhours > 0 Then
                'get hours

                pDuration = (lhours * 60 + oTimeSpan.Minutes).ToString.PadLeft(2, "0"c) & ":" &
                            oTimeSpan.Seconds.ToString.PadLeft(2, "0"c) & "." &
                            oTimeSpan.Milliseconds.ToString.PadLeft(3, "0"c)
            Else
                pDuration = (oTimeSpan.Minutes).ToString.PadLeft(2, "0"c) & ":" &
                            oTimeSpan.Seconds.ToString.PadLeft(2, "0"c) & "." &
                            oTimeSpan.Milliseconds.ToString.PadLeft(3, "0"c)

            End If

        Catch ex As Exception
            pBitDepth = ""
            pSamplingRate = ""
            pChannels = ""
            pDuration = ""

            XtraMessageBox.Show("Error in GetMediaInfo: " & ex.Message)
        End Try

        If lDolbyAtmosMetaData.Length > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Close raises the Closing handler below, which saves form settings before Dispose runs.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' Form settings are written and persisted on every close of the form, not only through
    ''' btnClose.
    ''' </summary>
    Private Sub frmAtmosEncode_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    ''' <summary>
    ''' Removes the selected rows. The DataRow objects are gathered first because deleting shifts
    ''' row handles, so deleting by handle inside the same loop would hit the wrong rows.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If GridView1.DataRowCount = 0 Then Exit Sub

        Dim lRowHandles As New ArrayList
        Dim i As Integer

        'build up a list of the row handles to remove, before removing them!
        For i = 0 To GridView1.SelectedRowsCount - 1
            ' Negative handles are DevExpress group rows, which have no DataRow and are skipped.
            If GridView1.GetSelectedRows()(i) >= 0 Then
                lRowHandles.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(i)))
            End If
        Next i

        ' After the For loop i equals SelectedRowsCount, so i = 0 means nothing was selected.
        If i = 0 Then
            XtraMessageBox.Show("No files selected. Click on any item to select - Use 'CTRL' or 'SHIFT' keys and 'click' to select multiple items (if required)", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'now remove the selected items from the grid

        Try
            ' The Finally makes EndUpdate run even if a Delete throws, so the grid does not stay
            ' frozen.
            GridView1.BeginUpdate()
            For i = 0 To lRowHandles.Count - 1
                DirectCast(lRowHandles.Item(i), DataRow).Delete()
            Next i

        Finally
            GridView1.EndUpdate()
        End Try

        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False

            btnCreate.Enabled = False
        End If
        Label1.Text = "" 'clear the text as we've removed one or more items from the queue
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ClearGrid(False)
    End Sub

    ''' <summary>
    ''' Empties the queue and disables the buttons. pAboutToAutoAddDecodedFiles only chooses the
    ''' status label text, which is set whether or not the grid had rows.
    ''' </summary>
    Private Sub ClearGrid(pAboutToAutoAddDecodedFiles As Boolean)
        If GridView1.DataRowCount = 0 Then
            If pAboutToAutoAddDecodedFiles = True Then
                Label1.Text = "Adding WAVs from Decoder..."
            Else
                Label1.Text = ""
            End If

            Exit Sub
        End If

        mdtFiles.Clear()
        GridView1.RefreshData()

        If GridView1.DataRowCount = 0 Then
            btnClear.Enabled = False
            btnRemove.Enabled = False
            btnCreate.Enabled = False

        End If

        If pAboutToAutoAddDecodedFiles = True Then
            Label1.Text = "Adding WAVs from Decoder..."
        Else
            Label1.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' True when every queued row's Channels equals the count implied by the layout combo's leading
    ''' text, e.g. "7.1.4" needs 12 and a 10-channel row fails. 7.1.2 and 5.1.4 both map to 10. An
    ''' empty queue passes, and text matching none of the prefixes leaves the expected count at 0.
    ''' Exceptions show a message and give False.
    ''' </summary>
    Private Function IsCheckValidChannelCountOk() As Boolean
        Dim lTestChannelCount As Integer
        Dim lRowCollection As New ArrayList

        ' Rows are copied into a list first, so the check runs over a fixed set of rows.
        For i As Integer = 0 To GridView1.DataRowCount - 1
            lRowCollection.Add(GridView1.GetDataRow(i))
        Next

        Dim lSelectedChannelCount As String = cboChannelLayouts.Text.Trim

        Try
            For Each lRow As DataRow In lRowCollection

                If lSelectedChannelCount.StartsWith("9.1.6") Then
                    lTestChannelCount = 16
                ElseIf lSelectedChannelCount.StartsWith("9.1.4") Then
                    lTestChannelCount = 14
                ElseIf lSelectedChannelCount.StartsWith("7.1.4") Then
                    lTestChannelCount = 12
                ElseIf lSelectedChannelCount.StartsWith("7.1.2") Then
                    lTestChannelCount = 10
                ElseIf lSelectedChannelCount.StartsWith("5.1.4") Then
                    lTestChannelCount = 10
                ElseIf lSelectedChannelCount.StartsWith("5.1.2") Then
                    lTestChannelCount = 8
                ElseIf lSelectedChannelCount.StartsWith("22.2") Then
                    lTestChannelCount = 24
                End If


                If GetInt(lRow.Item("Channels")) <> lTestChannelCount Then Return False

            Next

            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error in Checking ValidChannel Count" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reports only the first missing setting, checked in the order format, bitrate, dialnorm, DRC;
    ''' Dolby TrueHD is exempt from the bitrate check.
    ''' </summary>
    Private Function ValidateDDEEncodeUserSettings() As Boolean
        Dim lErr As String = ""

        If cboFormat.Text.Trim = "" Then
            lErr = "You must select the Dee output Format"

        ElseIf cboFormat.Text.Trim <> "Dolby TrueHD" And cboBitRate.Text.Trim = "" Then
            lErr = "You must set Bitrate for Format: " & cboFormat.Text.Trim

        ElseIf cboDialNorm.Text.Trim = "" Then
            lErr = "You must set DEE Dialnorm (-31db is recommended)"

        ElseIf cboDRC.Text.Trim = "" Then
            lErr = "You must set DEE DRC"
        End If

        If lErr <> "" Then
            XtraMessageBox.Show("Invalid DEE encode Setting: " & lErr, "DEE Settings not Valid", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the encode suffix from format, bitrate and layout: "Dolby Digital Plus (Online)" with
    ''' bitrate "768" and layout "5.1.4" gives "DDP_768_5.1.4". The format is matched untrimmed and
    ''' exactly, so an unlisted format yields just "_" plus the layout.
    ''' </summary>
    Private Function GetEncodeName() As String
        Dim lEncodeNameEnd As String = ""
        Select Case cboFormat.Text
            Case "Dolby TrueHD"
                lEncodeNameEnd = "TrueHD"

            Case "Dolby Digital Plus (Blu-ray)"
                lEncodeNameEnd = "DDP_BD_" & cboBitRate.Text.Trim & ""

            Case "Dolby Digital Plus (Online)"
                lEncodeNameEnd = "DDP_" & cboBitRate.Text.Trim & ""

        End Select

        lEncodeNameEnd = lEncodeNameEnd & "_" & cboChannelLayouts.Text

        Return lEncodeNameEnd
    End Function

    ''' <summary>
    ''' Other characters that are invalid in file names, such as "?" or "/", pass through unchanged.
    ''' </summary>
    Private Function ReplaceChars(pInputFileName As String) As String
        'converts some of the invalid file name characters to underscores to avoid issues with File operations
        ' ". " is replaced before single spaces, so "Track 1. Intro: 50%" becomes
        ' "Track_1_Intro_50" rather than containing "._".
        Return pInputFileName.Replace(". ", "_").Replace(" ", "_").Replace("%", "").Replace(":", "")

    End Function

    ''' <summary>
    ''' Returns True when the file is absent afterwards, including when it never existed; a failed
    ''' delete is shown and returns False.
    ''' </summary>
    Private Function DeleteFile(pFileName As String) As Boolean

        Try
            If IO.File.Exists(pFileName) Then
                IO.File.Delete(pFileName)
            End If

            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error Deleting file: " & pFileName & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Writes pOutputFileName as a copy of the template, replacing each whole line whose text
    ''' contains metadata:, audio:, offset:, fps: or sampleRate:, with the first key in that order
    ''' winning. Nested keys get four spaces of indent, while sampleRate is written at the left
    ''' margin. With prefix "Song_TrueHD" the metadata line becomes "    metadata:
    ''' Song_TrueHD.atmos.metadata".
    ''' </summary>
    Private Function CreateUpdatedAtmosMetaFile(ppTemplateFile As String, pOutputFileName As String, pOutputFilePrefix As String, pSampleRate As Integer) As Boolean

        ' The old file must go first because File.AppendText adds to existing content, so a
        ' leftover file would hold two copies of the template.
        Try
            'always delete the existing file (from a previous run if this file exists as it will be created new at the end of this procedure)
            If IO.File.Exists(pOutputFileName) Then
                IO.File.Delete(pOutputFileName)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error creating file: " & pOutputFileName & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Try

            Using sw As IO.StreamWriter = IO.File.AppendText(pOutputFileName)

                'now validate we can find the file

                If IO.File.Exists(pOutputFileName) = False Then
                    XtraMessageBox.Show("Error creating file: " & pOutputFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                Using lReader As New System.IO.StreamReader(ppTemplateFile, System.Text.Encoding.UTF8)

                    ' Peek returns -1 only at the end of the stream, so every line, blank ones
                    ' included, is copied.
                    While lReader.Peek() >= 0
                        Dim line As String = lReader.ReadLine()

                        If line.Contains("metadata:") Then
                            line = "    metadata: " & pOutputFilePrefix & ".atmos.metadata"

                        ElseIf line.Contains("audio:") Then
                            line = "    audio: " & pOutputFilePrefix & ".atmos.audio"

                        ElseIf line.Contains("offset:") Then
                            ' always assume no trimming
                            line = "    offset: 0.0"

                        ElseIf line.Contains("fps:") Then
                            ' fps is taken from the frame-rate combo text, while the sample rate
                            ' comes from the caller.
                            line = "    fps: " & cboFrameRate.Text.Trim

                        ElseIf line.Contains("sampleRate:") Then
                            line = "sampleRate: " & pSampleRate.ToString

                        End If
                        sw.WriteLine(line)

                    End While

                End Using

            End Using

            Return True

        Catch ex As Exception
            XtraMessageBox.Show("Error creating file: " & pOutputFileName & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs ffmpeg.exe from the application folder with the given arguments and blocks the calling
    ''' thread until it exits. True means it started and exited; its exit code and output are not
    ''' examined. A start failure, such as ffmpeg.exe not being found, is shown and gives False.
    ''' </summary>
    Private Function RunFFmpegAndGetOutput(pArguments As String) As Boolean

        Try
            Using lProgress As New Process()
                lProgress.StartInfo.CreateNoWindow = True
                lProgress.StartInfo.UseShellExecute = False
                lProgress.StartInfo.FileName = IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
                lProgress.StartInfo.Arguments = pArguments
                lProgress.Start()
                lProgress.WaitForExit()
            End Using

            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False
    End Function


End Class
