' Converts each row of the file grid into a Dolby Atmos master set, or passes each row to an MLP
' conversion routine, depending on the mode chosen in RunEncodingProcess. RunEncodingProcess
' copies the grid rows, checks the settings, and then awaits one file at a time while advancing
' the progress bar. In encode mode, ProcessFileAsync reads a row's columns and hands them to
' DoFileProcessAsync. DoFileProcessAsync writes the master files and can queue a Dolby encoder
' job, either with the batch controller or with the encoder queue form. The form's combos and
' checkboxes serve as shared state and are read again for every file.
Imports System.IO

Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Returns False only when a check fails before any file is touched; otherwise it returns True,
    ''' even if single files fail, because ProcessFileAsync discards DoFileProcessAsync's result.
    ''' </summary>
    Private Async Function RunEncodingProcess() As Task(Of Boolean)

        Dim rowCount As Integer = 0
        ' The rows are copied first, so the total count and the loop stay fixed for the whole run.
        Dim lList As New ArrayList
        For i = 0 To Me.GridView1.DataRowCount - 1
            lList.Add(Me.GridView1.GetDataRow(i))
        Next
        Dim ofTotalCount = lList.Count

        Me.ProgressBarControl1.Properties.Minimum = 0
        Me.ProgressBarControl1.Properties.Maximum = ofTotalCount
        Me.ProgressBarControl1.EditValue = 0

        ' Encode mode runs when the button is not showing "Convert" or when auto-decode mode is
        ' set; the flag is cleared so it applies to this one run only.
        If Me.btnCreate.Text <> "Convert" Or _InAutoDecodeMode = True Then
            _InAutoDecodeMode = False

            If Me.cboFrameRate.Text.Trim = "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show("No Encode Frame Rate selected. Please select a frame rate in dropdown at top)", "Error",
                                                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' The frame rate is saved before the channel check, so it is kept even if that check
            ' stops the run.
            Me.ConfigManager.Write("LastEncodeFrameRate", Me.cboFrameRate.Text.Trim)
            Me.ConfigManager.Persist()

            If Me.IsCheckValidChannelCountOk = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Can not Process: Not all Files channel count match the selected Channel Layout definition: " & Me.cboChannelLayouts.Text.Trim & vbCrLf & "All files must match the Definiton Channel Count", "Error",
                                                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' This is the same condition DoFileProcessAsync uses to decide whether to build a
            ' Dolby encoder job, so settings are only checked when they will be used.
            If Me.chkUseDolbyDEE.Checked = True And Not _DolbyEncoderFolder = "" Then
                If Me.ValidateDDEEncodeUserSettings() = False Then
                    Return False
                End If
            End If

            Me.ProgressBarControl1.Visible = True
            SaveEncodePreferenceSetting()
            rowCount = 1


            ' Each file is awaited before the next one starts, so only one file's conversion is in
            ' progress at a time.
            For Each r As DataRow In lList
                Me.Label1.Text = "Creating Atmos Master Files: " & r("FileName")
                Await ProcessFileAsync(rowCount, r, ofTotalCount)
                rowCount += 1
                Me.ProgressBarControl1.Increment(1)
            Next
            Me.ProgressBarControl1.Visible = False
            Me.Label1.Text = "Ready to Encode"
            ' Per-file settings have already been added to the batch controller inside
            ' DoFileProcessAsync; the batch-wide settings and process count are added last. Any
            ' error here is shown with an Information icon.
            Try
                _DolbyEncodeBatchController.NoOfEncodesToRun = Convert.ToInt32(Me.spinNoOfProcesses.Value)
                Dim lEncodeSettings As New BatcheEncodeSettings
                lEncodeSettings.DolbyEncoderFolder = _DolbyEncoderFolder
                lEncodeSettings.OutputM4A = Me.chkOutputM4A.Checked
                lEncodeSettings.OutputMKV = Me.chkOutputMKV.Checked
                lEncodeSettings.OutputMP4 = Me.chkOutputMP4.Checked
                _DolbyEncodeBatchController.AddBatchEncodeSettings(lEncodeSettings)
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error: " & ex.Message, "Error",
                                                           MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            ' Convert mode does no settings checks and does not persist any preferences.
            Me.ProgressBarControl1.Visible = True
            rowCount = 1
            For Each r As DataRow In lList
                Await ConvetrMLPFileAsync(rowCount, r, ofTotalCount)
                rowCount += 1
                Me.ProgressBarControl1.Increment(1)
            Next
            DevExpress.XtraEditors.XtraMessageBox.Show("Completed", "Processing Finished",
                                                       MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
        Me.ProgressBarControl1.Visible = False
        Me.Label1.Text = ""
        Return True

    End Function

    ''' <summary>
    ''' If pRow is Nothing, the defaults (empty names, zero rate, depth and channels, False) go
    ''' straight to DoFileProcessAsync. This function always returns 1.
    ''' </summary>
    Private Async Function ProcessFileAsync(i As Integer, pRow As DataRow, pOfTotal As Integer) As Task(Of Integer)

        Dim lFilename As String = ""
        Dim lFolder As String = ""
        Dim lSampleRate As Integer = 0
        Dim lBitDepth As Integer = 0
        Dim lNoOfChannels As Integer = 0
        Dim lDuration As String = ""
        Dim pADMBWF As Boolean
        If Not pRow Is Nothing Then
            With pRow
                lFilename = .Item("FileName")
                lFolder = .Item("Folder")
                lSampleRate = GetInt(.Item("Rate"))
                lBitDepth = GetInt(.Item("BitDepth"))
                lNoOfChannels = GetInt(.Item("Channels"))
                lDuration = GetString(.Item("Duration"))
                pADMBWF = GetBool(.Item("ADMBWF"))
            End With
        End If

        Me.Label1.Text = "Processing file: " & i & " of " & pOfTotal
        ' DoEvents lets the label repaint before the long await begins.
        Application.DoEvents()


        Await DoFileProcessAsync(lFilename, lFolder, lSampleRate, lBitDepth, lNoOfChannels, lDuration, pADMBWF)
        Return 1

    End Function


    ''' <summary>
    ''' Returns True only after the non-BWF path writes its .atmos file; the ADM BWF copy path
    ''' leaves lOK False even when it succeeds. Every failure shows a message and returns False
    ''' before the Dolby encoder step.
    ''' </summary>
    Private Async Function DoFileProcessAsync(pFileName As String, pFolder As String, pSampleRate As Integer, pBitDepth As Integer, pNoOfChannels As Integer, pEndTime As String, pADMBWF As Boolean) As Task(Of Boolean)

        Dim lOK As Boolean = False

        Dim lFullFilename = Path.Combine(pFolder, pFileName)
        Dim lPath = pFolder
        ' This is a folder named after the selected layout; it supplies the output.atmos,
        ' output.atmos.metadata and output.atmos.dbmd templates.
        Dim lOutputChannelFile = Path.Combine(Me._ChannelLayoutDefsFolder, Me.cboChannelLayouts.Text.Trim)
        Dim lEncodeName As String = GetEncodeName()

        ' Output goes either next to the source file or into an AtmosEncoded subfolder under it.
        If Me.cboOutputFolder.Text = "Under Source in Sub-Folder" Then
            lPath = Path.Combine(lPath, "AtmosEncoded")
        End If
        Try
            If Not Directory.Exists(lPath) Then
                Directory.CreateDirectory(lPath)
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating Output folder: " & lPath & vbCrLf & ex.Message, "Error",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Dim lFile = New FileInfo(lFullFilename)
        ' For "Song.wav", the extension text is removed (every occurrence of it, not only the
        ' last), the name is cleaned, and "_" plus the encode name is appended, giving something
        ' like "Song_" & lEncodeName.
        Dim lStrippedFilename As String = RemoveIllegalFileNameCharacters(ReplaceChars(lFile.Name.Replace(lFile.Extension(), ""))) & "_" & lEncodeName
        If pADMBWF = True Then
            ' file is BWF only - MLP no Bed file. Just write the file without Atmos Metadata file perfix - Convertr can process a renamed BWF

            Me.MarqueeProgressBarControl1.Visible = True
            ' An existing .wav with the same name is overwritten.
            lFile.CopyTo(Path.Combine(lPath, lStrippedFilename & ".wav"), True)
            Me.MarqueeProgressBarControl1.Visible = False
        Else

            ' call create Encode
            Dim lFFMpegParameters As String
            ' ".atmos.metadata" is the longest suffix this method writes, so if this path fits,
            ' the .caf, .atmos.audio, .atmos.dbmd and .atmos paths fit too.
            If Path.Combine(lPath, lStrippedFilename & ".atmos.metadata").Length > MAX_PATH Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf & Path.Combine(lPath, lStrippedFilename & ".atmos.metadata") & vbCrLf & "MMH cannot create the temp output file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            Dim lCafOutputFileName As String = Path.Combine(lPath, lStrippedFilename & ".caf")
            ' An old .caf is deleted so the existence check after encoding only sees a file from
            ' this run.
            If File.Exists(lCafOutputFileName) Then
                File.Delete(lCafOutputFileName)
            End If

            Dim lStartLabel = Me.Label1.Text
            Try
                ' A 24-channel source is remixed first, and the remixed file becomes the encoder
                ' input. If the remix fails, an error is shown and this file is not encoded.
                If pNoOfChannels = 24 Then
                    Me.Label1.Text = lStartLabel & " - Remixing to Dolby layout..."
                    Application.DoEvents()
                    ' From here on, the remixed file becomes the conversion input. If the remix
                    ' throws, lFullFilename still holds the original name, which the error message
                    ' shows.
                    Dim toppedWavPath As String = Await Remix24ChannelWav(lFullFilename, pBitDepth)
                    If String.IsNullOrEmpty(toppedWavPath) Then
                        Throw New IOException("Remix did not return an output file.")
                    End If
                    lFullFilename = toppedWavPath
                    Await Task.Delay(100)
                    Me.Label1.Text = lStartLabel
                    Application.DoEvents()
                End If
            Catch ex As Exception
                Me.Label1.Text = lStartLabel
                DevExpress.XtraEditors.XtraMessageBox.Show("Error remixing 24 channel file: " & lFullFilename & vbCrLf & ex.Message, "Error",
                                                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try


            If pBitDepth = 16 Then
                ' 16-bit sources keep the tool's default codec; other depths are forced to
                ' pcm_s24le. {RATE} is a placeholder that is filled in or removed below.
                lFFMpegParameters = "-i " & Chr(34) & lFullFilename & Chr(34) & " {RATE} " & Chr(34) & lCafOutputFileName & Chr(34)
            Else
                lFFMpegParameters = "-i " & Chr(34) & lFullFilename & Chr(34) & " -acodec pcm_s24le {RATE} " & Chr(34) & lCafOutputFileName & Chr(34)
            End If
            Dim lForceSampleRate = 0
            Dim lOutputFileSampleRate = pSampleRate
            ' Any rate other than 48000 is forced to 48000: 44100 and 96000 both become "-ar
            ' 48000", while 48000 drops the placeholder. The resulting rate is also what gets
            ' written into the .atmos file.
            If pSampleRate < 48000 Then
                lForceSampleRate = 48000
                ' Control rate of MLP so same as DTS file
            ElseIf pSampleRate > 48000 Then
                lForceSampleRate = 48000
            End If
            If lForceSampleRate > 0 Then
                lFFMpegParameters = lFFMpegParameters.Replace("{RATE}", "-ar " & lForceSampleRate)
                lOutputFileSampleRate = lForceSampleRate

            Else
                ' The leading space is removed together with the placeholder so no double space is
                ' left.
                lFFMpegParameters = lFFMpegParameters.Replace(" {RATE}", "")
            End If
            ' The layout and frame rate are persisted again for every file processed.
            Me.ConfigManager.Write("ChannelLayout", Me.cboChannelLayouts.Text)
            Me.ConfigManager.Write("LastEncodeFrameRate", Me.cboFrameRate.Text)
            Me.ConfigManager.Persist()
            Me.MarqueeProgressBarControl1.Visible = True
            ' DoEncode runs on a LongRunning task, so the awaited call does not block the UI
            ' thread; the encoder gets the form and the finished parameter string.
            Dim lTask = New Task(Sub()
                                     Dim lEncode = New clsFilesEncode With {
                                         .CreateAtmosFrm = Me,
                                         .FFMpegParameters = lFFMpegParameters
                                     }
                                     lEncode.DoEncode()
                                 End Sub, TaskCreationOptions.LongRunning)
            lTask.Start()
            Await lTask
            Me.MarqueeProgressBarControl1.Visible = False
            Await Task.Delay(10)
            ' Success of the conversion is judged only by whether the .caf file exists.
            If Not File.Exists(lCafOutputFileName) Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Error: Temporary Caf file not created: " & vbCrLf & lCafOutputFileName, "Info",
                                                       MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            ' The .caf is renamed to .atmos.audio, replacing any earlier file.
            FileMove(lCafOutputFileName, Path.Combine(lPath, lStrippedFilename & ".atmos.audio"), True)


            ' now copy required files from defs to Encoded folder and update Atmos metadata file
            File.Copy(Path.Combine(lOutputChannelFile, "output.atmos.metadata"), Path.Combine(lPath, lStrippedFilename & ".atmos.metadata"), True)
            ' The layout's metadata and dbmd templates are copied under the new base name,
            ' overwriting existing files.
            File.Copy(Path.Combine(lOutputChannelFile, "output.atmos.dbmd"), Path.Combine(lPath, lStrippedFilename & ".atmos.dbmd"), True)
            ' The .atmos file is built from the template using the new name and output rate; if
            ' this fails, the method returns before the Dolby encoder step.
            If Me.CreateUpdatedAtmosMetaFile(Path.Combine(lOutputChannelFile, "output.atmos"), Path.Combine(lPath, lStrippedFilename & ".atmos"), lStrippedFilename, lOutputFileSampleRate) Then
                lOK = True
            Else
                Return False
            End If



        End If
        ' This step also runs for ADM BWF files, which use the copied .wav as input.
        If Me.chkUseDolbyDEE.Checked = True And Not _DolbyEncoderFolder = "" Then
            'Encode Atmos Master to DD of DDP output in Encoded folder
            Dim lEncodeOutputFolder As String = lPath


            Dim lEncodeProperties As New clsDEEPproperties
            With lEncodeProperties
                ' The mapping uses the source channel count, so up to 14 channels gives 12 and
                ' more gives 16. For example, a 24-channel source that was remixed gives 16.
                If pNoOfChannels <= 12 Then
                    .Channels = 12
                ElseIf pNoOfChannels <= 14 Then
                    .Channels = 12  ' convert 14 channel file to 12 channel ddp format
                Else
                    .Channels = 16

                End If

                ' Dial norm "No" becomes "0", and a DRC choice such as "Film Standard" becomes
                ' "film_standard".
                .OpimisedDATARATE = If(CBool(Me.tsOptimiseBiteRate.EditValue), "true", "false")
                .DATARATE = Me.cboBitRate.Text.Trim
                .DIALNORM = If(Me.cboDialNorm.Text.Trim = "No", "0", Me.cboDialNorm.Text.Trim)
                .DRCPROFILE = Me.cboDRC.Text.ToLower().Replace(" ", "_").Trim
                .ENCODEFORMAT = "encode_to_dthd" 'this is a renamed Atmos file
                .ENDTIME = pEndTime
                .FRAMERATE = Me.cboFrameRate.Text.Trim
                'this for BWF only MLp as source - no bed
                If pADMBWF = True Then
                    ' The input is the copied .wav for ADM BWF files and the generated .atmos file
                    ' otherwise. Both paths are wrapped in double quotes.
                    .INPUTFILENAME = lStrippedFilename & ".wav"
                    .INPUTPATH = Chr(34) & lPath & Chr(34)
                Else
                    .INPUTFILENAME = lStrippedFilename & ".atmos"
                    .INPUTPATH = Chr(34) & lPath & Chr(34)
                End If


                ' A format not listed here leaves OUTPUTFILENAME unset.
                Select Case Me.cboFormat.Text
                    Case "Dolby TrueHD"

                        .OUTPUTFILENAME = lStrippedFilename & ".mlp"
                    Case "Dolby Digital Plus (Blu-ray)"
                        .OUTPUTFILENAME = lStrippedFilename & ".eb3"
                    Case "Dolby Digital Plus (Online)"
                        .OUTPUTFILENAME = lStrippedFilename & ".mp4"
                    Case Else

                End Select
                .OUTPUTPATH = Chr(34) & lEncodeOutputFolder & Chr(34)
                .PREPEND = GetString(Me.spinPrepend.Value)
                .TEMPPATH = Chr(34) & IO.Path.Combine(FileIO.SpecialDirectories.Temp, "MMH") & Chr(34)

            End With
            Try
                ' The MMH temp folder named in TEMPPATH is created here if missing; failure stops
                ' this file.
                If Not Directory.Exists(IO.Path.Combine(FileIO.SpecialDirectories.Temp, "MMH")) Then
                    Directory.CreateDirectory(IO.Path.Combine(FileIO.SpecialDirectories.Temp, "MMH"))
                End If
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error creating temp folder: " & IO.Path.Combine(FileIO.SpecialDirectories.Temp, "MMH") & vbCrLf & ex.Message, "Error",
                                                            MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' With the new queue, per-file settings are collected by the batch controller, which
            ' gets its batch settings at the end of RunEncodingProcess. Otherwise a single
            ' frmEncoderQueue is created on first use and reused for later files.
            If _NewPROCESSQUEUE = True Then
                ' Process file Centrally
                Dim lEncFile As New FileEncodeSettings With {
                    .FileName = pFileName,
                    .DDEProperties = lEncodeProperties,
                    .EncodeOutputFolder = lEncodeOutputFolder,
                    .EncodeFormat = Me.cboFormat.Text,
                    .OutputFileNameNoExtension = lStrippedFilename,
                    .OutputFileNameEncodeInfo = lEncodeName
                    }
                _DolbyEncodeBatchController.AddFileEncodeSettings(lEncFile)

            Else
                ' Process based on in Sync Call
                If _drmEncoderJobQueue Is Nothing Then
                    _drmEncoderJobQueue = New frmEncoderQueue()
                End If
                _drmEncoderJobQueue.LoadEncodeJobToQueue(pFileName, _DolbyEncoderFolder,
                                                        Me.cboFormat.Text, lEncodeProperties,
                                                         lEncodeOutputFolder, lStrippedFilename,
                                                        Me.chkOutputMKV.Checked, Me.chkOutputM4A.Checked, Me.chkOutputMP4.Checked)
            End If

        End If
        Return lOK
    End Function


End Class
