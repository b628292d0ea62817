' Decodes one queued audio file into a WAV in the decoder temp folder and reports progress and
' errors through the IQueueProcess events. StartProcess picks a route by file extension and, for
' container files, by the stream type in the decode settings. It first extracts the audio track
' into the temp folder with mkvextract, ffmpeg or MP4Box. RunAtmosDecoderNew then builds a
' gst-launch pipeline that writes the WAV and, when auto gain is on, measures its peak with
' ffmpeg. Every external tool runs hidden on a long-running task, and event handlers parse its
' redirected output lines. SetDecoderSettings must run before Start or StartProcess, because the
' input path, channel configuration and stream number come from it; SetBatchDecoderSettingsings
' only switches auto gain.
Imports System.Globalization
Imports System.IO
Imports System.Text
Public Class DolbyDecodeFileProcess
    Implements IQueueProcess

    ''' <summary>
    ''' Holds the path from the decode settings; it is both the name the queue shows and the input
    ''' path that StartProcess opens.
    ''' </summary>
    Private _FileName As String = ""
    ''' <summary>
    ''' Kept private so that decoder percentages pass through the throttling in UpdateProgress
    ''' before anything reaches the queue.
    ''' </summary>
    Private Event UpdateProgressBar(pValue As Integer)
    Public Event ProcessProgress(pValue As Integer) Implements IQueueProcess.ProcessProgress
    Public Event ProcessError(pErrorMessage As String) Implements IQueueProcess.ProcessError
    Public Event ProcessCompleted() Implements IQueueProcess.ProcessCompleted
    Private _Progress As Integer = 0
    Public ReadOnly Property Progress As Integer Implements IQueueProcess.Progress
        Get
            Return _Progress
        End Get
    End Property

    Public ReadOnly Property ProcessName As String Implements IQueueProcess.ProcessName
        Get
            Return _FileName
        End Get
    End Property

    ''' <summary>
    ''' Stopping is not supported: this returns an already completed False, and a running external
    ''' process keeps running.
    ''' </summary>
    Public Function StopProcess() As System.Threading.Tasks.Task(Of Boolean) Implements IQueueProcess.StopProcess
        Return Task.FromResult(False)
    End Function

    Private _ProcessProgressControl As utrlProcessProgress
    Public Function SetProcessProgressControl(ByRef pProcessProgressControl As utrlProcessProgress) As utrlProcessProgress
        _ProcessProgressControl = pProcessProgressControl
    End Function
    Public Property ProcessProgressControl As utrlProcessProgress Implements IQueueProcess.ProcessProgressControl
        Set(value As utrlProcessProgress)
            _ProcessProgressControl = value
        End Set
        Get
            Return _ProcessProgressControl
        End Get
    End Property

    Private _ProgressCount As Integer = 0
    ''' <summary>
    ''' Runs on the thread that delivers gst-launch output lines, not on the UI thread. With calls
    ''' of 10, 11, 12 and 13, the counter reaches 3 on the third call, so Progress becomes 12 and
    ''' the counter restarts at 0. Any exception, including one from an unset progress control,
    ''' becomes a ProcessError.
    ''' </summary>
    Private Sub UpdateProgress(pValue As Integer) Handles Me.UpdateProgressBar
        Try

            _ProcessProgressControl.UpdateProgress(pValue)
            _ProgressCount += 1
            ' The progress control gets every update, but Progress and the ProcessProgress event
            ' change only on every third call and on 100, which limits event traffic to the queue.
            If _ProgressCount > 2 Or pValue = 100 Then
                _ProgressCount = 0
                _Progress = pValue
                RaiseEvent ProcessProgress(pValue)
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error In UpdateProgress: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Carries the peak in dB, rounded to two places, together with the row in _DataRow.
    ''' </summary>
    Public Event MaxPeakVolumeFound(pValue As Double, pRow As DataRow)
    Private _DecoderSetting As FileDecodeSettings
    Private _BatcheDecodeSettings As BatcheDecodeSettings
    Private _InputFileName As String = ""
    Private _DecodedOutputWavFileName As String = ""
    Private _TempFolder As String
    ''' <summary>
    ''' A value of -100 means no peak was found. OnDataReceivedGetPeakVolume writes this field from
    ''' ffmpeg's output thread, and it is read only after ffmpeg has exited.
    ''' </summary>
    Private _MaxPeakVolume As Decimal = -100
    Private _ApplyAutoGain As Boolean = False
    Private _DataRow As DataRow
    Private _ChannelGain As Decimal = 0.0
    Private _SideChannelsBeforeRears As Boolean = False
    Public Sub New()
        ' The temp folder is fixed at construction. Every tool runs with it as working directory,
        ' so the relative output names used by the extract functions land in it.
        _TempFolder = GetDecoderTempFolder()
    End Sub
    Friend Sub SetDecoderSettings(pFileDecodeSettings As FileDecodeSettings)
        _DecoderSetting = pFileDecodeSettings
        _FileName = pFileDecodeSettings.FileName
        _InputFileName = _FileName
    End Sub
    Friend Sub SetBatchDecoderSettingsings(pBatcheDecodeSettings As BatcheDecodeSettings)
        _BatcheDecodeSettings = pBatcheDecodeSettings
        _ApplyAutoGain = _BatcheDecodeSettings.ApplyAutoGain
    End Sub
    Public Sub Start() Implements IQueueProcess.Start
        ' Blocks the caller until the whole extract and decode sequence has finished.
        StartProcess().GetAwaiter().GetResult()
    End Sub
    ''' <summary>
    ''' Blocks until gst-launch exits, so it is only called on the task that RunAtmosDecoderNew
    ''' starts. Both streams are read asynchronously before the wait, so neither redirected pipe can
    ''' fill up and stall the child process.
    ''' </summary>
    Private Sub RunGstlaunch(pArguments As String)
        Try

            Dim processInfo = New ProcessStartInfo(Path.Combine(gDolbyRefPlayerFolder, "gst-launch-1.0.exe"), pArguments)
            processInfo.CreateNoWindow = True
            processInfo.UseShellExecute = False
            processInfo.RedirectStandardError = True
            processInfo.RedirectStandardOutput = True
            processInfo.WorkingDirectory = _TempFolder
            Using process As Process = New Process()
                process.StartInfo = processInfo
                process.EnableRaisingEvents = True
                ' Handle events in real-time
                AddHandler process.OutputDataReceived, AddressOf onGstlaunchDataReceived
                AddHandler process.ErrorDataReceived, AddressOf onGstlaunchErrorReceived
                process.Start()
                process.BeginErrorReadLine()
                process.BeginOutputReadLine()
                ' This overload has no timeout, and it also waits until the redirected streams
                ' have been drained to the handlers, so every progress line is delivered before
                ' the method returns.
                process.WaitForExit()
                RemoveHandler process.OutputDataReceived, AddressOf onGstlaunchDataReceived
                RemoveHandler process.ErrorDataReceived, AddressOf onGstlaunchErrorReceived
            End Using
        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program: decoder.exe " & ex.Message)
        End Try
    End Sub
    Private Sub onGstlaunchDataReceived(sender As Object, e As DataReceivedEventArgs)
        ' A null Data marks the end of the stream and is skipped.
        If Not e.Data Is Nothing Then
            Try
                Dim vStr As String = GetString(e.Data)
                ' Check for Progress
                If vStr.Contains(" / ") Then
                    ' InStr is 1-based and Substring is 0-based, so adding 1 starts just after "
                    ' (". Example: a line ending "(45.6 %)" leaves "45.6", which rounds to 46.
                    ' Values of 100 and above are not forwarded. A line that fails to parse is
                    ' ignored, so reading goes on.
                    Dim vInt As Integer = CInt(Math.Round(GetSingle(vStr.Substring(InStr(vStr, " (") + 1).Replace(" %)", "")), 0, MidpointRounding.AwayFromZero))
                    If vInt < 100 Then
                        RaiseEvent UpdateProgressBar(vInt)
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Forwards each stderr line of gst-launch as a separate ProcessError.
    ''' </summary>
    Private Sub onGstlaunchErrorReceived(sender As Object, e As DataReceivedEventArgs)
        If Not e.Data Is Nothing Then
            Try
                RaiseEvent ProcessError("Decoder Error:" & e.Data)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs a tool from the application folder inside the temp folder. Its stderr lines go through
    ''' OnDataReceivedGetPeakVolume, and its stdout is not read by any handler.
    ''' </summary>
    Private Sub RunExe(pFileName As String, pArguments As String)
        Try

            Dim processInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, pFileName), pArguments) ' Launch pFileName
            processInfo.CreateNoWindow = True
            processInfo.UseShellExecute = False
            processInfo.RedirectStandardError = True
            processInfo.RedirectStandardOutput = True
            processInfo.WorkingDirectory = _TempFolder
            Using process As Process = New Process()
                process.StartInfo = processInfo
                process.EnableRaisingEvents = True
                AddHandler process.ErrorDataReceived, AddressOf OnDataReceivedGetPeakVolume
                process.Start()
                process.BeginErrorReadLine()
                process.WaitForExit()
                RemoveHandler process.ErrorDataReceived, AddressOf OnDataReceivedGetPeakVolume
            End Using

        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program: " & pFileName & " " & ex.Message)
        End Try
    End Sub
    Private Sub RunFFmpegAndGetPeakVolume(pDecodedOutputWavFileName As String)
        Try

            ' The astats filter reports only the overall peak, and the null muxer means ffmpeg
            ' analyses the audio without writing a file. The ignore_length option makes ffmpeg
            ' read the WAV data regardless of the length in its header.
            Dim processInfo = New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), $"-hide_banner -ignore_length true -i ""{pDecodedOutputWavFileName}"" -af astats=measure_overall=Peak_level:measure_perchannel=none -f null -")
            processInfo.CreateNoWindow = True
            processInfo.UseShellExecute = False
            processInfo.RedirectStandardError = True
            processInfo.RedirectStandardOutput = True
            processInfo.WorkingDirectory = _TempFolder
            Using process As Process = New Process()
                process.StartInfo = processInfo
                process.EnableRaisingEvents = True
                AddHandler process.ErrorDataReceived, AddressOf OnDataReceivedGetPeakVolume
                process.Start()
                process.BeginErrorReadLine()
                process.WaitForExit()
                RemoveHandler process.ErrorDataReceived, AddressOf OnDataReceivedGetPeakVolume
            End Using

        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program in RunFFmpegAndGetPeakVolume: " & pDecodedOutputWavFileName & " " & ex.Message)
        End Try
    End Sub
    Private Sub OnDataReceivedGetPeakVolume(sender As Object, e As DataReceivedEventArgs)
        If Not e.Data Is Nothing Then
            Try
                Dim vStr As String = e.Data.Trim
                If vStr.Contains("Peak level dB: ") Then
                    ' Example: "Peak level dB: -0.524" splits at the colon into " -0.524", which
                    ' is parsed with en-US rules and rounded to -0.52. A later matching line
                    ' overwrites an earlier one. An unparseable value is stored as 0, because
                    ' GetDecimal returns zero on failure.
                    Dim vValues As String() = vStr.Split(":")
                    _MaxPeakVolume = Decimal.Round(GetDecimal(vValues(1).Trim), 2, MidpointRounding.ToEven)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Null, DBNull and any failed conversion all give 0, because Nothing converts to zero for
    ''' Decimal. Strings are parsed with en-US rules, so "." is the decimal separator whatever the
    ''' machine culture.
    ''' </summary>
    Function GetDecimal(ByVal value As Object) As Decimal
        ' Check for null and DBNull
        Try
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return Nothing
            End If

            ' Convert the value to Decimal using the en-US culture
            Return CDec(Convert.ChangeType(value, GetType(Decimal), New CultureInfo("en-US")))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Async Function StartProcess() As Task(Of Boolean) Implements IQueueProcess.StartProcess
        Dim FileInfo As New FileInfo(_InputFileName)
        Dim filename As String = FileInfo.Name
        Dim extension As String = FileInfo.Extension.ToLower
        Dim fullName As String = FileInfo.Directory.FullName
        ' Example: "D:\Media\Movie.mkv" becomes "Movie" after the extension is removed and illegal
        ' characters are cleaned, so the decoder writes "Movie.wav" in the temp folder.
        filename = RemoveIllegalFileNameCharacters(filename.Replace(FileInfo.Extension, ""))
        _DecodedOutputWavFileName = Path.Combine(_TempFolder, filename & ".wav")
        Try
            ' The old WAV is deleted first, so the existence and size check in RunAtmosDecoderNew
            ' reflects only this run. If the delete fails, nothing is decoded.
            If File.Exists(_DecodedOutputWavFileName) Then File.Delete(_DecodedOutputWavFileName)
        Catch ex As Exception
            RaiseEvent ProcessError("Unable to delete temporary file: " & _DecodedOutputWavFileName & vbCrLf & ex.Message)
            Return False
        End Try
        ' The extension was lowercased earlier, so ".MLP" and ".mlp" take the same route.
        If extension = ".mlp" Then
            Await Me.RunAtmosDecoderNew(_InputFileName, "mlp", _DecoderSetting.ChannelConfigID, "")
        ElseIf extension = ".eac3" Then
            Await Me.RunAtmosDecoderNew(_InputFileName, "eac3", _DecoderSetting.ChannelConfigID, _DecoderSetting.DialNorm)
        ElseIf extension = ".thd" Or extension = ".truehd" Then
            ' For .thd and .truehd input, the extract step copies the source file into the temp
            ' folder as .mlp; the source stays where it is.
            Dim NewName As String = Await RunMKVExtractToMLP(_InputFileName, 0)
            If NewName <> "" Then
                Await Me.RunAtmosDecoderNew(NewName, "mlp", _DecoderSetting.ChannelConfigID, "")
            End If

        ElseIf extension = ".mkv" Then
            ' For containers the stream type comes from the decode settings. If the type matches
            ' none of the listed values, no tool runs and StartProcess still returns True.
            If _DecoderSetting.AtmosStreamType = "ec-3" Or _DecoderSetting.AtmosStreamType = "EAC3" Then
                Dim NewName As String = Await RunMKVExtractToEAC3(_InputFileName, _DecoderSetting.AtmosStreamNo)
                ' Decode failures are reported through ProcessError, not through the return value
                ' of StartProcess, which stays True.
                Await Me.RunAtmosDecoderNew(NewName, "eac3", _DecoderSetting.ChannelConfigID, _DecoderSetting.DialNorm)

            ElseIf _DecoderSetting.AtmosStreamType = "A_TRUEHD" Or _DecoderSetting.AtmosStreamType = "mlpa" Or _DecoderSetting.AtmosStreamType = "TrueHD" Then
                Dim NewName As String = Await RunMKVExtractToMLP(_InputFileName, _DecoderSetting.AtmosStreamNo)
                If NewName <> "" Then
                    Await Me.RunAtmosDecoderNew(NewName, "mlp", _DecoderSetting.ChannelConfigID, "")
                End If
            End If
        ElseIf extension = ".mka" Then
            If _DecoderSetting.AtmosStreamType = "ec-3" Or _DecoderSetting.AtmosStreamType = "EAC3" Then
                Dim NewName As String = Await RunMKVExtractToEAC3(_InputFileName, _DecoderSetting.AtmosStreamNo)
                Await Me.RunAtmosDecoderNew(NewName, "eac3", _DecoderSetting.ChannelConfigID, _DecoderSetting.DialNorm)
            ElseIf _DecoderSetting.AtmosStreamType = "A_TRUEHD" Or _DecoderSetting.AtmosStreamType = "mlpa" Or _DecoderSetting.AtmosStreamType = "TrueHD" Then
                Dim NewName As String = Await RunMKVExtractToMLP(_InputFileName, _DecoderSetting.AtmosStreamNo)
                If NewName <> "" Then
                    Await Me.RunAtmosDecoderNew(NewName, "mlp", _DecoderSetting.ChannelConfigID, "")
                End If
            End If
        ElseIf extension = ".mp4" Then
            If _DecoderSetting.AtmosStreamType = "ec-3" Or _DecoderSetting.AtmosStreamType = "EAC3" Then
                ' The stream index is fixed at 0 here; the MP4Box route selects the audio track by
                ' "#audio" and does not use the index.
                Dim vNewName As String = Await RunExtractToEAC3(_InputFileName, 0)
                Await Me.RunAtmosDecoderNew(vNewName, "eac3", _DecoderSetting.ChannelConfigID, _DecoderSetting.DialNorm)

            ElseIf _DecoderSetting.AtmosStreamType = "A_TRUEHD" Or _DecoderSetting.AtmosStreamType = "mlpa" Or _DecoderSetting.AtmosStreamType = "TrueHD" Then
                ' Extract Thd or try an decode MLP
                Dim vNewName As String = Await RunExtractToMLP(_InputFileName, _DecoderSetting.AtmosStreamNo)
                Await Me.RunAtmosDecoderNew(vNewName, "mlp", _DecoderSetting.ChannelConfigID, "")
            End If
        ElseIf extension = ".m4a" Then
            If _DecoderSetting.AtmosStreamType = "ec-3" Or _DecoderSetting.AtmosStreamType = "EAC3" Then
                Dim vNewName As String = Await RunExtractToEAC3(_InputFileName, 0)

                Await Me.RunAtmosDecoderNew(vNewName, "eac3", _DecoderSetting.ChannelConfigID, _DecoderSetting.DialNorm)
            ElseIf _DecoderSetting.AtmosStreamType = "A_TRUEHD" Or _DecoderSetting.AtmosStreamType = "mlpa" Or _DecoderSetting.AtmosStreamType = "TrueHD" Then
                ' Extract Thd or try an decode MLP
                Dim vNewName As String = Await RunExtractToMLP(_InputFileName, _DecoderSetting.AtmosStreamNo)
                Await Me.RunAtmosDecoderNew(vNewName, "mlp", _DecoderSetting.ChannelConfigID, "")
            End If
        Else
            RaiseEvent ProcessError("File conversion Not supported. It will be ignored: " & vbCrLf & _InputFileName)
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns the full temp path only when the extracted file exists and is not empty, and returns
    ''' "" in every other case. MP4 and M4A files go through MP4Box. Other files go through ffmpeg,
    ''' where "-map 0:a:1" would pick the second audio stream and "-acodec copy" keeps the bitstream
    ''' unchanged.
    ''' </summary>
    Private Async Function RunExtractToEAC3(pInputFile As String, pStream As Integer) As Task(Of String)

        Try
            Dim vEXE As String = "ffmpeg.exe"
            Dim vFI As New FileInfo(pInputFile)
            Dim vNewFileName As String = RemoveIllegalFileNameCharacters(vFI.Name.Replace(vFI.Extension, "") & ".eac3")
            If File.Exists(vNewFileName) Then File.Delete(vNewFileName)
            Dim vParams As String
            If vFI.Extension.ToLower = ".m4a" Or vFI.Extension.ToLower = ".mp4" Then
                vEXE = "mp4box.exe"
                vParams = $"-raw #audio:output=""{vNewFileName}"" ""{pInputFile}"""

            Else
                vParams = $"-i ""{pInputFile}"" -map 0:a:{pStream} -acodec copy -vn ""{vNewFileName}"""
            End If
            Await RunExeBGAndGetOutput(vEXE, vParams)
            If File.Exists(Path.Combine(_TempFolder, vNewFileName)) Then
                If New FileInfo(Path.Combine(_TempFolder, vNewFileName)).Length > 0 Then
                    Return Path.Combine(_TempFolder, vNewFileName)
                End If
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error In RunFFMpegExtractToEAC3: " & ex.Message)
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same success rule as RunExtractToEAC3, returning "" when the extracted file is
    ''' missing or empty, but writes an .mlp file.
    ''' </summary>
    Private Async Function RunExtractToMLP(pInputFile As String, pStream As Integer) As Task(Of String)
        Try
            Dim vEXE As String = "ffmpeg.exe"
            Dim vFI As New FileInfo(pInputFile)
            Dim vNewFileName As String = RemoveIllegalFileNameCharacters(vFI.Name.Replace(vFI.Extension, "") & ".mlp")
            If File.Exists(vNewFileName) Then File.Delete(vNewFileName)
            Dim vParams As String
            If vFI.Extension.ToLower = ".m4a" Or vFI.Extension.ToLower = ".mp4" Then
                vEXE = "mp4box.exe"
                ' MP4Box takes the track's own ID (MediaInfo's ID), while pStream counts audio
                ' streams only.
                Using MI As New MediaInfo(pInputFile)
                    ' Example: if the second audio stream (pStream 1) has track ID 3, the
                    ' arguments become "-raw 3:output=...".
                    vParams = $"-raw {GetInt(MI.Get_(StreamKind.Audio, pStream, "ID", InfoKind.Text, InfoKind.Name))}:output=""{vNewFileName}"" ""{pInputFile}"""
                End Using

            Else
                vParams = $"-i ""{pInputFile}"" -map 0:a:{pStream} -acodec copy ""{vNewFileName}"""
            End If
            Await RunExeBGAndGetOutput(vEXE, vParams)
            If File.Exists(Path.Combine(_TempFolder, vNewFileName)) Then
                If New FileInfo(Path.Combine(_TempFolder, vNewFileName)).Length > 0 Then
                    Return Path.Combine(_TempFolder, vNewFileName)
                End If
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error In RunExtractToMLP: " & ex.Message)
            Return ""
        End Try
        Return ""
    End Function
    Private Async Function RunMKVExtractToEAC3(pInputFile As String, pStream As Integer) As Task(Of String)
        Try
            Dim vEXE As String = "mkvextract.exe"
            Dim vFI As New FileInfo(pInputFile)
            ' mkvextract writes to the underscore form of the name, and the result is then moved
            ' to the cleaned name in vNewFile. The returned path therefore matches the naming used
            ' by the other routes.
            Dim vNewFileName As String = vFI.Name.Replace(vFI.Extension, "").Replace(" ", "_") & ".eac3" ' mkvextract gives error if space in name
            Dim vNewFile As String = RemoveIllegalFileNameCharacters(vFI.Name.Replace(vFI.Extension, "") & ".eac3")
            If File.Exists(vNewFileName) Then File.Delete(vNewFileName)
            ' pStream is passed to mkvextract's "tracks N:file" argument as given in
            ' AtmosStreamNo.
            Dim vParams As String = """" & pInputFile & """  tracks " & pStream & ":" & vNewFileName
            Await RunExeBGAndGetOutput(vEXE, vParams)
            ' Unlike the ffmpeg and MP4Box routes, an existing output file counts as success even
            ' when it is empty.
            If File.Exists(Path.Combine(_TempFolder, vNewFileName)) Then
                FileMove(Path.Combine(_TempFolder, vNewFileName), Path.Combine(_TempFolder, vNewFile), True)
                Return Path.Combine(_TempFolder, vNewFile)
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error in RunMKVExtractToEAC3:  " & ex.Message)
        End Try
        Return ""
    End Function
    Private Async Function RunMKVExtractToMLP(pInputFile As String, pStream As Integer) As Task(Of String)

        Try
            Dim vEXE As String = "mkvextract.exe"
            Dim vFI As New FileInfo(pInputFile)
            Dim vNewFileName As String = vFI.Name.Replace(vFI.Extension, "").Replace(" ", "_") & ".truehd"
            Dim vNewFile As String = RemoveIllegalFileNameCharacters(vFI.Name.Replace(vFI.Extension, "") & ".mlp")
            If vFI.Extension.ToLower = ".thd" Or vFI.Extension.ToLower = ".truehd" Then
                ' Raw TrueHD input skips mkvextract. The copy overwrites any earlier .mlp of the
                ' same name in the temp folder.
                File.Copy(pInputFile, Path.Combine(_TempFolder, vNewFile), True)
                Return Path.Combine(_TempFolder, vNewFile)
            End If
            If File.Exists(vNewFileName) Then File.Delete(vNewFileName)

            Dim vParams As String = """" & pInputFile & """ tracks " & pStream & ":" & vNewFileName

            Await RunExeBGAndGetOutput(vEXE, vParams)
            If File.Exists(Path.Combine(_TempFolder, vNewFileName)) Then
                FileMove(Path.Combine(_TempFolder, vNewFileName), Path.Combine(_TempFolder, vNewFile), True)
                Return Path.Combine(_TempFolder, vNewFile)
            End If

        Catch ex As Exception
            RaiseEvent ProcessError("Error in RunMKVExtractToMLP: " & ex.Message)
        End Try

        Return ""
    End Function
    Private Async Function RunAtmosDecoderNew(pInputFile As String, pOutputFileType As String, pChannelConfigID As Integer, pDialNorm As String) As Task(Of Boolean)
        Try
            Dim vDecoderEXE As String = Path.Combine(gDolbyRefPlayerFolder, "gst-launch-1.0.exe")
            Dim vDecoderParams As String = "--gst-plugin-path """ & Path.Combine(gDolbyRefPlayerFolder, "gst-plugins") & """ --force-position"
            ' Backslashes are doubled so that gst-launch's pipeline parser keeps them as path
            ' separators instead of treating them as escapes.
            Dim vOutputFile As String = _DecodedOutputWavFileName.Replace("\", "\\")
            Dim vInputFile As String = pInputFile
            If pInputFile.Contains("\") Then vInputFile = pInputFile.Replace("\", "\\")
            If pOutputFileType = "eac3" Then
                ' E-AC-3 gets one of three dynamic range settings. Without a dial norm, DRC is
                ' suppressed. If GetInt of the dial norm is above -27, for example -24, the
                ' custom-0 DRC mode is used. Otherwise, for example at -31, the decoder's default
                ' applies.
                If pDialNorm <> "" Then
                    If GetInt(pDialNorm) > -27 Then
                        vDecoderParams &= $" filesrc location=""{vInputFile}"" ! dlbac3parse ! dlbaudiodecbin ac3dec-drop-delay=true ac3dec-drc-mode=custom-0 out-ch-config={pChannelConfigID} ! audio/x-raw,format=S32LE ! wavenc ! filesink location=""{vOutputFile}"""
                    Else
                        vDecoderParams &= $" filesrc location=""{vInputFile}"" ! dlbac3parse ! dlbaudiodecbin ac3dec-drop-delay=true out-ch-config={pChannelConfigID} ! audio/x-raw,format=S32LE ! wavenc ! filesink location=""{vOutputFile}"""

                    End If
                Else
                    vDecoderParams &= $" filesrc location=""{vInputFile}"" ! dlbac3parse ! dlbaudiodecbin ac3dec-drop-delay=true ac3dec-drc-suppress=true out-ch-config={pChannelConfigID} ! audio/x-raw,format=S32LE ! wavenc ! filesink location=""{vOutputFile}"""
                End If
            ElseIf pOutputFileType = "mlp" Then
                ' TrueHD decoding uses the presentation index from the decode settings and ignores
                ' pDialNorm. Every branch produces 32-bit little-endian PCM, which wavenc wraps as
                ' WAV.
                vDecoderParams &= $" filesrc location=""{vInputFile}"" ! dlbtruehdparse align-major-sync=false ! dlbaudiodecbin truehddec-presentation={_DecoderSetting.TruehdDecPresentation} out-ch-config={pChannelConfigID} ! audio/x-raw,format=S32LE ! wavenc ! filesink location=""{vOutputFile}"""
            Else
                RaiseEvent ProcessError("Error in RunAtmosDecoder: Input file not EAC3 or MLP " & pInputFile)
                Return False
            End If
            gLogList.Add("Running Decoder on: " & vInputFile)
            ' LongRunning gives the blocking WaitForExit in RunGstlaunch its own thread instead of
            ' tying up a pool worker.
            Dim vDecoderTask As New Task(Sub() RunGstlaunch(vDecoderParams), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            vDecoderTask.Start()
            Await vDecoderTask
            Await Task.Delay(50)
            If File.Exists(vOutputFile) Then
                Dim vFI = New FileInfo(vOutputFile)
                ' An output of 1024 bytes or less counts as a failed decode, so a file holding
                ' little beyond a WAV header is not accepted.
                If vFI.Length > 1024 Then
                    gLogList.Add("Atmos Decoder created: " & vOutputFile)
                    If _ApplyAutoGain Then
                        ' The peak is measured on the freshly decoded WAV, and the event fires
                        ' only when a value above the -100 sentinel was found.
                        _MaxPeakVolume = Await GetMaxPeakVolumeAsync(vOutputFile)
                        If _MaxPeakVolume > -100 Then
                            RaiseEvent MaxPeakVolumeFound(_MaxPeakVolume, _DataRow)
                        End If
                    End If
                    Return True
                Else
                    gLogList.Add("Atmos Decoder failed for: " & pInputFile)
                    RaiseEvent ProcessError("Atmos Decoder failed for: " & pInputFile)
                    Return False
                End If
            Else
                gLogList.Add("Atmos Decoder failed for: " & pInputFile)
                RaiseEvent ProcessError("Atmos Decoder failed for: " & pInputFile)
                Return False
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error in RunAtmosDecoderNew: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the shared _MaxPeakVolume once ffmpeg has exited. If ffmpeg prints no matching line,
    ''' whatever the field held before is returned. A missing file or an exception gives -100.
    ''' </summary>
    Private Async Function GetMaxPeakVolumeAsync(pDecodedOutputWavFileName As String) As Task(Of Decimal)
        Try
            If File.Exists(pDecodedOutputWavFileName) Then
                Dim vPeakTask As New Task(Sub() RunFFmpegAndGetPeakVolume(pDecodedOutputWavFileName), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
                vPeakTask.Start()
                Await vPeakTask
                Return _MaxPeakVolume
            End If
        Catch ex As Exception

        End Try
        Return -100.0
    End Function

    ''' <summary>
    ''' RunExe catches its own errors and reports them through ProcessError, so this normally
    ''' returns True once the tool has exited, whether or not the tool succeeded.
    ''' </summary>
    Private Async Function RunExeBGAndGetOutput(pFileName As String, pArguments As String) As Task(Of Boolean)
        Try
            Dim vExeTask As New Task(Sub() RunExe(pFileName, pArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            vExeTask.Start()
            Await vExeTask
            Return True
        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program: " & pFileName & vbCrLf & ex.Message)
            Return False
        End Try
    End Function
End Class
