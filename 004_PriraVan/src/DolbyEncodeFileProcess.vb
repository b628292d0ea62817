' Encodes one audio file with the external dee.exe tool and can then repackage the result with
' ffmpeg as MKV, MP4, M4A or a raw .eac3 stream. Callers give it per-file settings and batch
' settings first, then call Start, which blocks on StartProcess. StartProcess fills an XML
' template into a config in Temp\EVDETRA and runs dee.exe on a long-running task. It reads
' progress from the tool's standard output, and that progress goes through the private
' UpdateProgressBar event to the progress control and ProcessProgress. It then judges success only
' by whether the expected output file exists and hands that file to ProcesstEncodedFileAsync.
' Failures are reported through ProcessError instead of being thrown, and most steps carry on
' after reporting.
Imports System.IO
Imports System.Text

Public Class DolbyEncodeFileProcess
    Implements IQueueProcess

    Private _InputFileName As String = ""
    ''' <summary>
    ''' Set only when the input is a .wav and an .m4a with the same path and name sits beside it;
    ''' that file then serves as the tag source, because WAV and W64 inputs are never used as one.
    ''' </summary>
    Private _OriginalInputFileWithTags As String = ""
    Private _DolbyEncoderFolder As String
    ''' <summary>
    ''' Carries the values that CreateDEEXMLfile substitutes for the template placeholders,
    ''' including the input name that also names the config file.
    ''' </summary>
    Private _DDEProperties As clsDEEPproperties
    Private _EncodeOuputFolder As String = ""
    Private _EncoderXMLTemplate As String = ""
    ''' <summary>
    ''' Extension the encoder is expected to write; StartProcess turns ".ec3" into ".mp4" before it
    ''' looks for the output.
    ''' </summary>
    Private _OutputFileType As String = ""
    ''' <summary>
    ''' Stays False until SetFileEncodeSettings matches a supported format, and StartProcess refuses
    ''' to run while it is False.
    ''' </summary>
    Private _EncodeDataValid As Boolean = False
    ''' <summary>
    ''' Output name without extension; the expected encoder output and the temporary files that are
    ''' deleted are all built from it.
    ''' </summary>
    Private _OutputFilePrefix As String
    Private _OutputFileNameEncodeInfo As String
    Private _BatcheEncodeSettings As BatcheEncodeSettings
    Private _StopProcessing As Boolean = False
    ''' <summary>
    ''' Holds the last value that passed the throttle in UpdateProgress, not every value the encoder
    ''' reported.
    ''' </summary>
    Private _Progress As Integer = 0

    ''' <summary>
    ''' Raised from the stdout handler and from StartProcess, and handled in UpdateProgress, so
    ''' every progress value passes through one throttle.
    ''' </summary>
    Private Event UpdateProgressBar(pValue As Integer)
    Public Event ProcessProgress(pValue As Integer) Implements IQueueProcess.ProcessProgress
    Public Event ProcessError(pError As String) Implements IQueueProcess.ProcessError
    Public Event ProcessCompleted() Implements IQueueProcess.ProcessCompleted
    Public ReadOnly Property Progress As Integer Implements IQueueProcess.Progress
        Get
            Return _Progress
        End Get
    End Property
    Public ReadOnly Property ProcessName As String Implements IQueueProcess.ProcessName
        Get
            Return _InputFileName
        End Get
    End Property

    ''' <summary>
    ''' UpdateProgress uses this property's backing field. If it is Nothing, the Try block fails at
    ''' its first line, so ProcessProgress is not raised either.
    ''' </summary>
    Public Property ProcessProgressControl As utrlProcessProgress Implements IQueueProcess.ProcessProgressControl


    ''' <summary>
    ''' Counts calls since the last forwarded value; the throttle in UpdateProgress resets it.
    ''' </summary>
    Private _ProgressCount As Integer = 0
    Private Sub UpdateProgress(pValue As Integer) Handles Me.UpdateProgressBar
        Try
            ' Progress comes in on the process output thread, so the control update is posted
            ' through BeginInvoke instead of being made directly.
            _ProcessProgressControl.BeginInvoke(Sub() _ProcessProgressControl.UpdateProgress(pValue))

            _ProgressCount += 1
            ' Only every third update, and any value of 100, reaches ProcessProgress and _Progress;
            ' the progress control gets every value. With calls of 10, 20, 30, 40, only 30 is
            ' forwarded, and the counter restarts.
            If _ProgressCount > 2 Or pValue = 100 Then
                _ProgressCount = 0
                _Progress = pValue
                RaiseEvent ProcessProgress(pValue)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Must run before StartProcess: it maps the format label to a template file and an expected
    ''' output extension. For example, "Dolby Digital Plus (Online)" selects
    ''' dee_configTemplateDDP_ec3.xml and ".ec3".
    ''' </summary>
    Friend Sub SetFileEncodeSettings(pFileEncodeSettings As FileEncodeSettings)

        With pFileEncodeSettings

            _InputFileName = .FileName
            _DDEProperties = .DDEProperties
            _EncodeOuputFolder = .EncodeOutputFolder
            _OutputFilePrefix = .OutputFileNameNoExtension
            _OutputFileNameEncodeInfo = .OutputFileNameEncodeInfo

            Select Case .EncodeFormat
                Case "Dolby TrueHD"
                    _EncoderXMLTemplate = "dee_configTemplate.xml"
                    _OutputFileType = ".mlp"
                Case "Dolby Digital Plus (Blu-ray)"
                    _EncoderXMLTemplate = "dee_configTemplateDDP.xml"
                    _OutputFileType = ".eb3"
                Case "Dolby Digital Plus (Online)"
                    _EncoderXMLTemplate = "dee_configTemplateDDP_ec3.xml"
                    _OutputFileType = ".ec3"
                ' An unknown label leaves _EncodeDataValid False and returns before the tag-source
                ' lookup, so a later StartProcess reports invalid data and stops.
                Case Else
                    _EncodeDataValid = False
                    RaiseEvent ProcessError("Encoding Format not supported: " & .EncodeFormat)
                    Exit Sub
            End Select

            ' Replace works case-insensitively on the whole path, so "C:\a\Song.WAV" is checked as
            ' "C:\a\Song.m4a".
            Dim fileInfo As New FileInfo(_InputFileName)
            If fileInfo.Extension.ToLower = ".wav" Then
                If File.Exists(_InputFileName.Replace(".wav", ".m4a", StringComparison.OrdinalIgnoreCase)) Then
                    _OriginalInputFileWithTags = _InputFileName.Replace(".wav", ".m4a", StringComparison.OrdinalIgnoreCase)
                End If
            End If

            _EncodeDataValid = True
        End With
    End Sub

    ''' <summary>
    ''' Copies only the encoder folder and the three output flags into a new object, so later
    ''' changes to the caller's object have no effect. StartProcess reads these flags, so this must
    ''' also run first.
    ''' </summary>
    Friend Sub SetBatchEncoderSettingsings(pBatcheEncodeSettings As BatcheEncodeSettings)

        With pBatcheEncodeSettings
            _BatcheEncodeSettings = New BatcheEncodeSettings
            _DolbyEncoderFolder = .DolbyEncoderFolder
            _BatcheEncodeSettings.DolbyEncoderFolder = .DolbyEncoderFolder
            _BatcheEncodeSettings.OutputMKV = .OutputMKV
            _BatcheEncodeSettings.OutputM4A = .OutputM4A
            _BatcheEncodeSettings.OutputMP4 = .OutputMP4
        End With
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until the whole encode and repackaging finish, and discards the
    ''' Boolean result.
    ''' </summary>
    Public Sub Start() Implements IQueueProcess.Start
        StartProcess.GetAwaiter.GetResult()
    End Sub

    ''' <summary>
    ''' Runs only after StartProcess has found the expected output, so intermediate files are kept
    ''' when the encode fails.
    ''' </summary>
    Private Sub CleanupTemporaryFiles()

        DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".atmos")
        DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".atmos.audio")
        DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".atmos.dbmd")
        DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".atmos.metadata")
        ' This is the same Temp\EVDETRA folder that CreateDEEXMLfile writes its config into.
        DeleteTempFile(System.IO.Path.Combine(FileIO.SpecialDirectories.Temp, "EVDETRA"), _OutputFilePrefix & ".xml")

    End Sub

    ''' <summary>
    ''' A missing file is ignored, and a failed delete is reported but never stops the caller.
    ''' </summary>
    Private Sub DeleteTempFile(pFolder As String, pFileName As String)
        Dim filePath As String = System.IO.Path.Combine(pFolder, pFileName)

        Try
            If IO.File.Exists(filePath) Then
                System.IO.File.Delete(filePath)
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error deleting temp file: " & filePath)
        End Try
    End Sub

    ''' <summary>
    ''' Exit codes are not checked; StartProcess decides success afterwards by looking for the
    ''' output file.
    ''' </summary>
    Private Sub RunDEE(pArguments As String)
        Try
            Dim psi As New ProcessStartInfo(System.IO.Path.Combine(_DolbyEncoderFolder, "dee.exe"), pArguments) With {
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .RedirectStandardError = True,
                .RedirectStandardOutput = True
            }

            Using lvProcess As Process = New Process()
                lvProcess.EnableRaisingEvents = True

                AddHandler lvProcess.OutputDataReceived, AddressOf OnDataReceived
                AddHandler lvProcess.ErrorDataReceived, AddressOf OnErrorReceived
                lvProcess.StartInfo = psi
                lvProcess.Start()

                ' Both redirected streams are read asynchronously. The parameterless WaitForExit
                ' also waits for those readers to finish, so every line is handled before the
                ' handlers are removed.
                lvProcess.BeginOutputReadLine()
                lvProcess.BeginErrorReadLine()
                lvProcess.WaitForExit()

                RemoveHandler lvProcess.OutputDataReceived, AddressOf OnDataReceived
                RemoveHandler lvProcess.ErrorDataReceived, AddressOf OnErrorReceived
            End Using

        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program: dee.exe " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Standard error is drained through GetString and then discarded; nothing from it reaches
    ''' ProcessError.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)
        Try
            Dim vbOut As String = GetString(e.Data)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)
        Dim vbOut As String

        Try
            vbOut = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' InStr is 1-based, so adding 17 to its result gives the zero-based index just past
            ' "Overall progress: ". Dropping the last three characters then leaves the number: for
            ' "Overall progress: 37.0%" the tail is "37.0%" and the parsed value is 37. Text that
            ' does not parse as an integer is skipped.
            If vbOut.Contains("Overall progress:") Then
                Dim vbpProgress As String = vbOut.Substring(InStr(vbOut, "Overall progress: ") + 17)
                Dim intProgress As Integer
                If Integer.TryParse(vbpProgress.Substring(0, (vbpProgress.Length - 3)), intProgress) Then
                    RaiseEvent UpdateProgressBar(intProgress)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the ffmpeg.exe in the application folder without redirecting its output, and blocks
    ''' until it exits; callers check for the output file themselves.
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String)

        Try
            Dim psi As New ProcessStartInfo(System.IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe"), pArguments) With {
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .WindowStyle = ProcessWindowStyle.Hidden
            }
            Using lvProcess As New Process With {.StartInfo = psi}
                lvProcess.Start()
                lvProcess.WaitForExit()
            End Using

        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program ffmpeg.exe " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as RunFFmpeg, using MP4Box.exe from the application folder.
    ''' </summary>
    Private Sub RunMP4box(pArguments As String)

        Try
            Dim psi As New ProcessStartInfo(System.IO.Path.Combine(AppContext.BaseDirectory, "MP4Box.exe"), pArguments) With {
                .CreateNoWindow = True,
                .UseShellExecute = False,
                .WindowStyle = ProcessWindowStyle.Hidden
            }
            Using lvProcess As New Process With {.StartInfo = psi}
                lvProcess.Start()
                lvProcess.WaitForExit()
            End Using

        Catch ex As Exception
            RaiseEvent ProcessError("Error running external program mb4box.exe " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the template line by line into Temp\EVDETRA\&lt;input name&gt;.xml and returns that
    ''' full path. On any failure it reports the error and returns "", which StartProcess treats as
    ''' fatal.
    ''' </summary>
    Private Function CreateDEEXMLfile(ppTemplateFile As String, pDDEProperrties As clsDEEPproperties) As String


        Dim lvReturnString As String
        Dim lvInputFileInfo As FileInfo = New FileInfo(pDDEProperrties.INPUTFILENAME)

        ' The config takes the input's name with its extension replaced, so "song.wav" becomes
        ' "song.xml" in Temp\EVDETRA.
        Dim lvDEEConfigFile As String = lvInputFileInfo.Name.Replace(lvInputFileInfo.Extension, ".xml")
        Dim lvDEEConfigFileWithPath = System.IO.Path.Combine(FileIO.SpecialDirectories.Temp, "EVDETRA", lvDEEConfigFile)

        ' The delete is needed because File.AppendText appends; without it, a config left from an
        ' earlier run would get a second copy of the template added after it.
        Try
            If IO.File.Exists(lvDEEConfigFileWithPath) Then
                System.IO.File.Delete(lvDEEConfigFileWithPath)
            End If

        Catch ex As Exception
            RaiseEvent ProcessError("Error Deleting file: " & lvDEEConfigFileWithPath & vbCrLf & ex.Message)
            Return ""
        End Try

        ' The end time is normalised once, before the loop, and an unusable value turns into "".
        Dim lvEndTime As String = ValidatesEndTime(pDDEProperrties.ENDTIME)

        Try
            ' AppendText creates the file but not its folder, so a missing Temp\EVDETRA folder
            ' throws here and is reported by the Catch below.
            Using vWriter As StreamWriter = File.AppendText(lvDEEConfigFileWithPath)
                If Not System.IO.File.Exists(lvDEEConfigFileWithPath) Then
                    Return ""
                End If

                Using vReader As New StreamReader(ppTemplateFile, Encoding.UTF8)
                    ' Each line gets at most one substitution, because the ElseIf chain stops at
                    ' the first match; a line holding two placeholders keeps the second one as it
                    ' is.
                    Do While vReader.Peek >= 0
                        Dim vLine As String = vReader.ReadLine
                        If vLine.Contains("[INPUTFILENAME]") Then
                            ' Names and paths pass through XmlText; the numeric and format values
                            ' are inserted exactly as they are.
                            vLine = vLine.Replace("[INPUTFILENAME]", XmlText(pDDEProperrties.INPUTFILENAME))
                        ElseIf vLine.Contains("[INPUTPATH]") Then
                            vLine = vLine.Replace("[INPUTPATH]", XmlText(pDDEProperrties.INPUTPATH))
                        ElseIf vLine.Contains("[FRAMERATE]") Then
                            vLine = vLine.Replace("[FRAMERATE]", pDDEProperrties.FRAMERATE)
                        ElseIf vLine.Contains("<optimize_data_rate>") Then
                            vLine = vLine.Replace("<optimize_data_rate>false", "<optimize_data_rate>" & pDDEProperrties.OpimisedDATARATE.ToLower)
                        ElseIf vLine.Contains("[DATARATE]") Then
                            vLine = vLine.Replace("[DATARATE]", pDDEProperrties.DATARATE)
                        ElseIf vLine.Contains("[ENCODEFORMAT]") Then
                            vLine = vLine.Replace("[ENCODEFORMAT]", pDDEProperrties.ENCODEFORMAT)
                        ElseIf vLine.Contains("[ENDTIME]") Then
                            vLine = vLine.Replace("[ENDTIME]", lvEndTime)
                        ElseIf vLine.Contains("<prepend_silence_duration>0.0<") Then
                            vLine = vLine.Replace("<prepend_silence_duration>0.0", "<prepend_silence_duration>" & pDDEProperrties.PREPEND)
                        ElseIf vLine.Contains("[DRCPROFILE]") Then
                            vLine = vLine.Replace("[DRCPROFILE]", pDDEProperrties.DRCPROFILE)
                        ElseIf vLine.Contains("[CHANNELS]") Then
                            ' The channel count written is always 16, whatever the properties
                            ' hold.
                            vLine = vLine.Replace("[CHANNELS]", "16")
                        ElseIf vLine.Contains("[DIALNORM]") Then
                            vLine = vLine.Replace("[DIALNORM]", pDDEProperrties.DIALNORM)
                        ElseIf vLine.Contains("[OUTPUTFILENAME]") Then
                            vLine = vLine.Replace("[OUTPUTFILENAME]", XmlText(pDDEProperrties.OUTPUTFILENAME))
                        ElseIf vLine.Contains("[OUTPUTPATH]") Then
                            vLine = vLine.Replace("[OUTPUTPATH]", XmlText(pDDEProperrties.OUTPUTPATH))
                        ElseIf vLine.Contains("[TEMPPATH]") Then
                            vLine = vLine.Replace("[TEMPPATH]", XmlText(pDDEProperrties.TEMPPATH))
                        End If
                        vWriter.WriteLine(vLine)
                    Loop
                End Using
            End Using
            ' This is reached only after both streams have closed, so the returned file is
            ' complete.
            lvReturnString = lvDEEConfigFileWithPath

        Catch ex As Exception
            RaiseEvent ProcessError("Error creating file: " & lvDEEConfigFileWithPath & vbCrLf & ex.Message)
            Return ""
        End Try

        Return lvReturnString
    End Function

    ''' <summary>
    ''' Turns "." into ":" and splits. "02:03.456" gives three parts and returns "00:02:03:45".
    ''' "1:02:03.45" gives four parts and returns "1:02:03:45". Only the first two characters of the
    ''' last part are kept. Any other part count, a last part shorter than two characters, or a
    ''' Nothing input returns "".
    ''' </summary>
    Private Function ValidatesEndTime(pTimeString As String) As String

        Try
            Dim lvTimeElements() As String = pTimeString.Replace(".", ":").Split(":")

            If UBound(lvTimeElements) = 2 Then
                Dim lvHour As String = lvTimeElements(0)
                Dim lvMinute As String = lvTimeElements(1)
                Dim lvSeconds As String = lvTimeElements(2)
                Return "00:" & lvTimeElements(0) & ":" & lvTimeElements(1) & ":" & lvSeconds.Substring(0, 2)
            ElseIf UBound(lvTimeElements) = 3 Then
                Dim lvMilliSeconds As String = lvTimeElements(3)
                Return lvTimeElements(0) & ":" & lvTimeElements(1) & ":" & lvTimeElements(2) & ":" & lvMilliSeconds.Substring(0, 2)
            End If

        Catch ex As Exception
            RaiseEvent ProcessError("Error in ValidatesEndTime:" & vbCrLf & ex.Message)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Sets the stop flag and waits 100 ms. An Async Function that ends without Return completes
    ''' with False.
    ''' </summary>
    Public Async Function StopProcess() As Task(Of Boolean) Implements IQueueProcess.StopProcess

        _StopProcessing = True
        Await Task.Delay(100)

    End Function

    Public Async Function StartProcess() As Task(Of Boolean) Implements IQueueProcess.StartProcess

        Try

            If Not _EncodeDataValid Then
                RaiseEvent ProcessError("The Encoder Data in invalid: " & _InputFileName)
                Await Task.Delay(50)
                Return False
            End If

            ' The space check uses 10737418240 bytes (10 GiB) on the output folder; a shortfall
            ' only raises a warning and the encode still goes ahead.
            If Not CheckIsEnoughDriveSpace(10737418240L, _EncodeOuputFolder, False) Then
                RaiseEvent ProcessError("Warning: Temp Disk Space is very low, Encode may fail")
            End If

            ' The template is read from the application folder and named by the format chosen in
            ' SetFileEncodeSettings.
            Dim lvDEEConfigXMLFile As String = CreateDEEXMLfile(System.IO.Path.Combine(AppContext.BaseDirectory, _EncoderXMLTemplate), _DDEProperties)
            If lvDEEConfigXMLFile <> "" Then
                If Not File.Exists(lvDEEConfigXMLFile) Then
                    RaiseEvent ProcessError("Error in: CreateDEEXMLfile: " & _InputFileName)
                    Await Task.Delay(50)
                    Return False
                End If

                ' The config path is wrapped in quotes so that folders with spaces still reach
                ' dee.exe as one argument.
                Dim lvArguments As String = "--progress-interval 500 --progress -x """ & lvDEEConfigXMLFile & """"

                ' A LongRunning task gives the blocking WaitForExit its own thread, so the
                ' awaiting caller is not holding a pool thread.
                Dim lvTask As New Task(Sub() RunDEE(lvArguments), TaskCreationOptions.LongRunning)
                lvTask.Start()
                Await lvTask
                Await Task.Delay(50)

                ' These .mlp side files are removed whatever format was encoded; DeleteTempFile
                ' ignores them when they are absent.
                DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.log")
                DeleteTempFile(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.mll")

                ' The ".ec3" template produces an MP4 container, so that is the file to look for.
                Select Case _OutputFileType
                    Case ".ec3"
                        _OutputFileType = ".mp4"
                End Select

                ' Existence of this file is the only success test, because neither the dee.exe
                ' exit code nor its error output is checked.
                If System.IO.File.Exists(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & _OutputFileType)) Then
                    CleanupTemporaryFiles()
                    ' An .mp4 result is always post-processed, even with no outputs selected, so
                    ' it is converted to .eac3 and the intermediate file is removed.
                    If _BatcheEncodeSettings.OutputMKV Or _BatcheEncodeSettings.OutputMP4 Or _BatcheEncodeSettings.OutputM4A Or _OutputFileType = ".mp4" Then
                        Await ProcesstEncodedFileAsync(_OutputFilePrefix, _OutputFileType, _EncodeOuputFolder, _InputFileName, _BatcheEncodeSettings, _OutputFileNameEncodeInfo)
                        Await Task.Delay(10)
                    End If

                    ' A value of 100 always passes the UpdateProgress throttle, so the bar ends
                    ' full on both success and failure.
                    RaiseEvent UpdateProgressBar(100)

                    Return True
                Else
                    RaiseEvent UpdateProgressBar(100)
                    Return False
                End If

            Else
                RaiseEvent ProcessError("Error in: CreateDEEXMLfile")
                Await Task.Delay(50)
                Return False
            End If

        Catch ex As Exception
            RaiseEvent ProcessError("Error in: StartProcess for file: " & _InputFileName & vbCrLf & ex.Message)

        End Try

        ' Reached only when an exception was caught above; every other path has already returned.
        Await Task.Delay(5)
        Return False

    End Function

    ''' <summary>
    ''' Output names come from the input's file name, with its extension replaced by the encode info
    ''' in brackets plus the new extension. For example, "song.flac" with info "640k_5.1" becomes
    ''' "song (640k 5.1).mkv". The function always returns True and reports failures only through
    ''' ProcessError.
    ''' </summary>
    Private Async Function ProcesstEncodedFileAsync(pEncodedFilePrefix As String, pOutputFileExtension As String, pEncodedOutputFolder As String, pInputFile As String, pBatcheEncodeSettings As BatcheEncodeSettings, pOutputFileNameEncodeInfo As String) As Task(Of Boolean)

        Dim lvInputFile As FileInfo = New FileInfo(pInputFile)
        Dim lvFileExtention As String = lvInputFile.Extension.ToLower

        Dim lvEncodedFile As FileInfo = New FileInfo(System.IO.Path.Combine(pEncodedOutputFolder, pEncodedFilePrefix & pOutputFileExtension))
        Dim lvEncodedFileEncondeInfo As String = " (" & pOutputFileNameEncodeInfo.Replace("_", " ") & ")"

        ' An existing target is deleted first, because the ffmpeg command used for MKV has no
        ' overwrite flag.
        If pBatcheEncodeSettings.OutputMKV Then
            Dim lvMKVFilename As String = System.IO.Path.Combine(pEncodedOutputFolder, lvInputFile.Name.Replace(lvFileExtention, lvEncodedFileEncondeInfo & ".mkv", StringComparison.OrdinalIgnoreCase))

            Try
                If IO.File.Exists(lvMKVFilename) Then
                    System.IO.File.Delete(lvMKVFilename)
                End If

                Await ConvertToMKVAsync(lvEncodedFile.FullName, lvMKVFilename)
            Catch ex As Exception
                RaiseEvent ProcessError("Error creating Output file: " & lvMKVFilename & vbCrLf & ex.Message)
            End Try
        End If

        Dim lvOutputFilename As String = System.IO.Path.Combine(pEncodedOutputFolder, lvInputFile.Name.Replace(lvFileExtention, lvEncodedFileEncondeInfo & ".mp4", StringComparison.OrdinalIgnoreCase))

        If pBatcheEncodeSettings.OutputMP4 Then
            Try
                If IO.File.Exists(lvOutputFilename) Then
                    System.IO.File.Delete(lvOutputFilename)
                End If

                ' An encoder output that is already MP4 (the ".ec3" route) is copied; other
                ' results are remuxed through ffmpeg.
                If lvEncodedFile.Extension.ToLower = ".mp4" Then
                    lvEncodedFile.CopyTo(lvOutputFilename)
                    ' Tags come from the input itself unless it is WAV or W64; in that case they
                    ' come from the sibling .m4a when SetFileEncodeSettings found one. The remux
                    ' branch below skips the sibling .m4a.
                    If Not (lvFileExtention = ".wav" Or lvFileExtention = ".w64") Then
                        CopyTags(_InputFileName, lvOutputFilename, False)
                    ElseIf _OriginalInputFileWithTags <> "" Then
                        CopyTags(_OriginalInputFileWithTags, lvOutputFilename, False)
                    End If
                Else
                    Await ConvertToMP4Async(lvEncodedFile.FullName, lvOutputFilename, False)
                    If Not (lvFileExtention = ".wav" Or lvFileExtention = ".w64") Then
                        CopyTags(_InputFileName, lvOutputFilename, False)
                    End If
                End If

            Catch ex As Exception
                RaiseEvent ProcessError("Error creating Output file: " & lvOutputFilename & vbCrLf & ex.Message)
            End Try
        End If

        If pBatcheEncodeSettings.OutputM4A Then
            Dim lvM4AOutputFilename As String = System.IO.Path.Combine(pEncodedOutputFolder, lvInputFile.Name.Replace(lvFileExtention, lvEncodedFileEncondeInfo & ".m4a", StringComparison.OrdinalIgnoreCase))
            Try
                If IO.File.Exists(lvM4AOutputFilename) Then
                    System.IO.File.Delete(lvM4AOutputFilename)
                End If

                If lvEncodedFile.Extension.ToLower = ".mp4" Then
                    If IO.File.Exists(lvEncodedFile.FullName) Then
                        lvEncodedFile.CopyTo(lvM4AOutputFilename)
                        If Not (lvFileExtention = ".wav" Or lvFileExtention = ".w64") Then
                            CopyTags(_InputFileName, lvM4AOutputFilename, False)
                        End If
                    End If
                Else
                    ' The M4A is first written under an MP4 name, e.g. "song (x).m4a" becomes
                    ' "song (x)-temp.mp4", and is then moved onto the .m4a name with FileMove.
                    Dim lvOutputFileTemp As String = lvM4AOutputFilename.Replace(".m4a", "-temp.mp4")
                    Await ConvertToMP4Async(lvEncodedFile.FullName, lvOutputFileTemp, False)
                    If IO.File.Exists(lvOutputFileTemp) Then
                        FileMove(lvOutputFileTemp, lvM4AOutputFilename, True)
                    End If

                    If Not (lvFileExtention = ".wav" Or lvFileExtention = ".w64") Then
                        CopyTags(_InputFileName, lvM4AOutputFilename, False)
                    ElseIf _OriginalInputFileWithTags <> "" Then
                        CopyTags(_OriginalInputFileWithTags, lvM4AOutputFilename, False)
                    End If

                End If

            Catch ex As Exception
                RaiseEvent ProcessError("Error creating Output file: " & lvM4AOutputFilename & vbCrLf & ex.Message)
            End Try
        End If

        ' These extension tests are case-sensitive, unlike the ToLower checks above, and they use
        ' the encoder output's own extension.
        Try
            If lvEncodedFile.Extension = ".mp4" Then
                ' An MP4 intermediate has its first audio stream extracted to a .eac3 named like
                ' the other outputs, and is then deleted.
                Await ConvertToEAC3Async(lvEncodedFile.FullName, System.IO.Path.Combine(pEncodedOutputFolder, lvInputFile.Name.Replace(lvFileExtention, lvEncodedFileEncondeInfo & ".eac3", StringComparison.OrdinalIgnoreCase)))
                If IO.File.Exists(lvEncodedFile.FullName) Then
                    System.IO.File.Delete(lvEncodedFile.FullName)
                End If
            End If

            If lvEncodedFile.Extension = ".eb3" Then
                ' An .eb3 result is renamed in place to .eac3, and any existing .eac3 is deleted
                ' first so that the move can succeed. For example, "D:\out\song.eb3" becomes
                ' "D:\out\song.eac3".
                If File.Exists(lvEncodedFile.FullName.Replace(lvEncodedFile.Extension, ".eac3")) Then
                    System.IO.File.Delete(lvEncodedFile.FullName.Replace(lvEncodedFile.Extension, ".eac3"))
                End If

                If File.Exists(lvEncodedFile.FullName) Then
                    System.IO.File.Move(lvEncodedFile.FullName, lvEncodedFile.FullName.Replace(lvEncodedFile.Extension, ".eac3"))
                End If
            End If
        Catch ex As Exception
            RaiseEvent ProcessError("Error in Final Cleanup: " & lvEncodedFile.FullName & vbCrLf & ex.Message)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' MP4 input copies all audio streams; any other input copies the first audio stream into the
    ''' MKV.
    ''' </summary>
    Private Async Function ConvertToMKVAsync(pInputFile As String, pOutputMKVfilename As String) As Task(Of Boolean)

        Dim lvArguments As String
        If pInputFile.EndsWith(".mp4") Then
            lvArguments = "-i """ & pInputFile & """ -map 0:a -codec copy """ & pOutputMKVfilename & """"
        Else
            lvArguments = "-i """ & pInputFile & """ -c:a:0 copy """ & pOutputMKVfilename & """"
        End If

        Dim lvTask As New Task(Sub() RunFFmpeg(lvArguments), TaskCreationOptions.LongRunning)
        lvTask.Start()
        Await lvTask

        ' Only a missing output is reported; the function returns True in every case.
        If Not File.Exists(pOutputMKVfilename) Then
            RaiseEvent ProcessError("Error creating Output file in 'ConvertToMKVAsync': " & pOutputMKVfilename)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Both calls in this class pass False, so ffmpeg does the work. The MP4Box branch reads the
    ''' field _InputFileName instead of pInputFile.
    ''' </summary>
    Private Async Function ConvertToMP4Async(pInputFile As String, pOutputMP4filename As String, Optional pUseMp4Box As Boolean = False) As Task(Of Boolean)

        Dim lvArguments As String
        If pUseMp4Box Then
            lvArguments = "-add """ & _InputFileName & "#audio"" -new """ & pOutputMP4filename & """"
            Dim lvTask As New Task(Sub() RunMP4box(lvArguments), TaskCreationOptions.LongRunning)
            lvTask.Start()
            Await lvTask
        Else
            ' "-strict -2" lets ffmpeg accept experimental features while it copies all audio
            ' streams without re-encoding.
            lvArguments = "-i """ & pInputFile & """ -map 0:a -codec copy -strict -2 """ & pOutputMP4filename & """"
            Dim lvTask As New Task(Sub() RunFFmpeg(lvArguments), TaskCreationOptions.LongRunning)
            lvTask.Start()
            Await lvTask
        End If

        If Not File.Exists(pOutputMP4filename) Then
            RaiseEvent ProcessError("Error creating Output file In 'ConvertToMP4Async': " & pOutputMP4filename)
        End If

        Return True

    End Function

    Private Async Function ConvertToEAC3Async(pInputFile As String, pOutputEAC3filename As String) As Task(Of Boolean)

        ' "-y" overwrites any existing target, and "-vn" drops video. The output is not checked,
        ' and True is always returned.
        Dim lvTask As New Task(Sub() RunFFmpeg("-y -i """ & pInputFile & """ -map 0:a:0 -acodec copy -vn """ & pOutputEAC3filename & """"), TaskCreationOptions.LongRunning)
        lvTask.Start()
        Await lvTask
        Return True

    End Function


End Class
