Imports System.IO

''' <summary>
''' Keeps the pass-1 measurements in fields so pass 2 can read them. The fields are never reset, so
''' one instance should process one file at a time.
''' </summary>
Public Class clsLoudnessNorm
    Dim measured_I As String = "" 'IL 
    Dim measured_tp As String = "" ' TP 
    Dim measured_LRA As String = "" 'LRA 
    Dim measured_thresh As String = ""
    Dim measured_offset As String = ""
    Dim _NoOfChannels As Integer = 0
    Dim _PCMstring As String = ""

    ''' <summary>
    ''' Runs two ffmpeg passes: measure, then apply loudnorm with the measured values, then resample
    ''' to the source's own sample rate. Returns the output path, or "" if an exception is caught.
    ''' </summary>
    Public Function ApplyLoudNorm(pFileName As String, pBackUpParentFolder As String, pIntegratedLoudnessTarget As Single, pLoudnessRangeTarget As Single, pPeakTarget As Single, Optional pSampleRate As Int32 = 0) As String
        'Pass 1 get the loudness values from the music track
        Dim vOutputFileName As String = ""
        Dim vWorkingFile As String = ""
        Dim vOriginalFolder As String = ""
        Dim vFileExtension As String = ""
        Dim vSampleRate As Integer = 0
        Dim vBitDepth As Integer = 0
        Try
            'Set up the paths
            If Not GetFileNamesForConversion(pFileName, pBackUpParentFolder, vWorkingFile, vOutputFileName, vOriginalFolder, vFileExtension) Then
                Return "" 'fail
            End If

            ' MediaInfo failure leaves the sample rate and bit depth at 0.
            GetMediaInfo(vWorkingFile, _NoOfChannels, vSampleRate, vBitDepth)

            Dim vBitDepthStr As String = "28"
            ' Only 16, 24 and 32 bit set _PCMstring. Any other depth, including 0, leaves it as an
            ' earlier call on this instance set it, or empty on the first call.
            Select Case vBitDepth
                Case 16
                    _PCMstring = " -c:a pcm_s16le "
                    vBitDepthStr = "24"

                Case 24
                    _PCMstring = " -c:a pcm_s24le "
                    vBitDepthStr = "28"

                Case 32
                    _PCMstring = " -c:a pcm_s32le "
                    vBitDepthStr = "32"

            End Select
            ' Must finish before the next line, because measured_I and the other fields are filled
            ' by OnFFmegErrorReceived while this pass runs.
            RunFFmpegAndGetLoudNormStats(vWorkingFile)
            Dim vFI As New FileInfo(vWorkingFile)
            Dim vExt As String = vFI.Extension
            ' Example: "song.flac" becomes "song-tempLN.flac".
            Dim vTempLNName As String = Path.Combine(vFI.DirectoryName, Path.GetFileNameWithoutExtension(vWorkingFile) & "-tempLN" & vExt)
            If File.Exists(vTempLNName) Then File.Delete(vTempLNName)
            'Apply the loud Norm filter to the tempLN file
            ' ffmpeg prints the measured values with a point, so Val reads them whatever the culture.
            RunExeAndApplyLoudNorm(vWorkingFile, vTempLNName, pIntegratedLoudnessTarget, pLoudnessRangeTarget, pPeakTarget, Val(measured_I), Val(measured_tp), Val(measured_LRA), Val(measured_thresh))
            ' ffmpeg is given no -y, so the output file must not already exist before resampling.
            If File.Exists(vOutputFileName) Then File.Delete(vOutputFileName)
            'Sample rate convert with ffmpeg using the soxr resampler
            If File.Exists(vTempLNName) Then
                Dim vCommand As String = "-i """ & vTempLNName & """ -af aresample=resampler=soxr:out_sample_rate={0}:precision={1} """ & vOutputFileName & """"
                RunExe("ffmpeg.exe", String.Format(vCommand, vSampleRate, vBitDepthStr))
            End If

            ' The tempLN file is removed whether or not the resample produced output.
            If File.Exists(vTempLNName) Then File.Delete(vTempLNName)

            ' If no output was produced, the original is left untouched.
            If File.Exists(vOutputFileName) Then
                'copy TAGS to the new file
                CleanUpOutputFile(vWorkingFile, vOutputFileName, pBackUpParentFolder)
            End If
            Return vOutputFileName
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in ApplyLoudNorm:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function
    Private Sub RunFFmpegAndGetLoudNormStats(pFileName As String)
        ' "-f null -" decodes the whole track without writing a file. The loudnorm summary goes to
        ' stderr, where the handler reads it.
        Dim vCommand As String = "-i """ & pFileName & """ -filter:a loudnorm=print_format=summary -f null -"
        Try
            Using vProcess As New Process()
                'Suppress cmd Window
                vProcess.StartInfo.CreateNoWindow = True
                vProcess.StartInfo.UseShellExecute = False
                'Redirect standard output and OnErrorReceived
                vProcess.StartInfo.RedirectStandardOutput = True
                vProcess.EnableRaisingEvents = True
                vProcess.StartInfo.RedirectStandardError = True
                AddHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived
                vProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
                vProcess.StartInfo.Arguments = vCommand
                vProcess.Start()
                vProcess.BeginErrorReadLine() 'the event will be raised for every line that is written to the error stream
                ' Draining stdout stops ffmpeg from blocking on a full pipe.
                vProcess.StandardOutput.ReadToEnd() 'we must read from the stream, as we redirected it
                ' With no timeout, WaitForExit also waits for the async stderr events to finish,
                ' so the measured fields are complete after this line.
                vProcess.WaitForExit()
                RemoveHandler vProcess.ErrorDataReceived, AddressOf OnFFmegErrorReceived
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: " & "ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub GetMediaInfo(pMusicFileName As String, ByRef pChannels As String, ByRef pSampleRate As Integer, ByRef pBitDepth As Integer)
        ' Outputs are cleared first so a MediaInfo failure returns empty or zero values rather
        ' than old ones.
        pChannels = ""
        pSampleRate = 0
        pBitDepth = 0
        Try
            Using vCodec As New MediaInfo(pMusicFileName)
                pChannels = vCodec.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
                pSampleRate = modUtils.GetInt(vCodec.Get_(StreamKind.Audio, 0, "SamplingRate", InfoKind.Text, InfoKind.Name))
                pBitDepth = modUtils.GetInt(vCodec.Get_(StreamKind.Audio, 0, "BitDepth", InfoKind.Text, InfoKind.Name))
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error getting media file codec data: " & pMusicFileName & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub OnFFmegErrorReceived(sender As Object, e As System.Diagnostics.DataReceivedEventArgs)
        'Data is sent to this sub for every line ffmpeg writes to the error stream

        Dim vData As String
        Try
            vData = modUtils.GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try

        ' Only "Input ..." summary lines carry the values needed for pass 2.
        If vData.StartsWith("Input") = False Then Exit Sub

        Try
            If vData.Contains("Input Integrated") Then
                ' Takes 6 characters from index 20. A shorter line throws, the empty Catch
                ' swallows it, and the field keeps its previous value.
                Dim vValue As String = vData.Substring(20, 6).Trim
                measured_I = vValue
            ElseIf vData.Contains("Input True Peak") Then
                Dim vValue As String = vData.Substring(20, 6).Trim
                measured_tp = vValue
            ElseIf vData.Contains("Input LRA") Then
                Dim vValue As String = vData.Substring(20, 6).Trim
                measured_LRA = vValue
            ElseIf vData.Contains("Input Threshold") Then
                Dim vValue As String = vData.Substring(20, 6).Trim
                measured_thresh = vValue

            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RunExeAndApplyLoudNorm(pFileName As String, pOutputFileName As String, pIntegratedLoudnessTarget As Single, pLoudnessRangeTarget As Single, pTruePeakTarget As Single, pMeasured_I As Single, measured_tp As Single, measured_LRA As Single, measured_thresh As Single)
        'ffmpeg Linear loudness normalisation example
        '     ffmpeg -i input.wav -af loudnorm=I=-16:LRA=11:TP=-1.5:linear=true:print_format=summary -ar 48k output.wav
        'Complex command: use now
        '    ffmpeg -i input.wav -af  loudnorm=I=-16:LRA=11:TP=-1.5:measured_I=-27.13:measured_LRA=18.23:measured_TP=-5.79:measured_thresh=-37.93:offset=0.71 -ar 48k output.wav
        'Example: Create 16 bit PCM - 
        '   ffmpeg -y -i "input.mp3" -c:a pcm_s16le "output.wav"

        Dim vInv As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim vCommand As String = "-hide_banner -i """ & pFileName & """ [PCMSTRING] -filter:a loudnorm=linear=true:i=" & pIntegratedLoudnessTarget.ToString(vInv) & ":lra=" & pLoudnessRangeTarget.ToString(vInv) & ":tp=" & pTruePeakTarget.ToString(vInv) & ":offset=0.0:"

        ' offset is fixed at 0.0, and linear=true makes loudnorm use these measured values for a
        ' single gain change.
        vCommand &= "measured_I=" & pMeasured_I.ToString(vInv) & ":measured_tp=" & measured_tp.ToString(vInv) & ":measured_LRA=" & measured_LRA.ToString(vInv) & ":measured_thresh=" & measured_thresh.ToString(vInv) & " """ & pOutputFileName & """"

        ' A PCM codec matching the source bit depth is forced only for .wav input. Other formats
        ' use ffmpeg's default encoder for the extension.
        If pFileName.ToLower.EndsWith(".wav") Then
            vCommand = vCommand.Replace("[PCMSTRING]", _PCMstring)
        Else
            vCommand = vCommand.Replace("[PCMSTRING]", "")
        End If
        Try
            Using InputStream As New Process
                'Suppress cmd Window
                InputStream.StartInfo.CreateNoWindow = True
                InputStream.StartInfo.UseShellExecute = False
                'Redirect standard output and standard error
                InputStream.StartInfo.RedirectStandardOutput = True
                InputStream.EnableRaisingEvents = True
                InputStream.StartInfo.RedirectStandardError = True
                InputStream.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
                InputStream.StartInfo.Arguments = vCommand
                InputStream.Start()
                InputStream.BeginErrorReadLine() 'the event will be raised for every line that is written to the error stream
                InputStream.StandardOutput.ReadToEnd() 'we must read from the stream, as we redirected it
                ' Must run before the caller checks for vTempLNName.
                InputStream.WaitForExit()

                InputStream.Close()
                InputStream.Dispose()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: " & "ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub OnErrorReceived(ByVal sender As Object, xout As DataReceivedEventArgs)
        ''Data is sent to this sub upon successful event
        If Not String.IsNullOrEmpty(xout.Data) Then
            If xout.Data.StartsWith("In:") Then
                'Line is ,  In: 0.0%  0:00:00 [ 0:00:00 ] Out: 11.5M [   +∞  -inf] Clip: 0
                Exit Sub
            ElseIf xout.Data.StartsWith("Pk lev dB") Then
                Exit Sub
            ElseIf xout.Data.StartsWith("RMS lev dB") Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Example with no backup folder: "C:\Music\a.flac" gives the output "C:\Music\a-temp.flac",
    ''' and the working file stays the original. Any exception returns False without a message.
    ''' </summary>
    Private Function GetFileNamesForConversion(pFileName As String, pBackUpOriginalToFolder As String, ByRef pWorkingFile As String, ByRef pOutputFileName As String, ByRef pOriginalFolder As String, ByRef pFileExtension As String) As Boolean
        Try
            Dim vFI As New FileInfo(pFileName)
            pOriginalFolder = vFI.Directory.FullName
            Dim vFileName = vFI.Name
            Dim vExt As String = vFI.Extension
            pFileExtension = vExt

            'add on the back up folder is specified       
            If pBackUpOriginalToFolder <> "" Then
                pWorkingFile = pFileName
                pOutputFileName = MakeOutputPaths(pFileName, pBackUpOriginalToFolder)
                If pOutputFileName = "" Then Return False
            Else
                'just add -temp to the original file name for the conversion
                pWorkingFile = pFileName
                pOutputFileName = IO.Path.Combine(pOriginalFolder, IO.Path.GetFileNameWithoutExtension(pFileName) & "-temp" & vExt)
            End If
            'Clear the conversion file, if it exists.   
            If pOutputFileName.Length > modUtils.MAX_PATH Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf & "MMH cannot process the file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Clears a leftover output from an earlier run.
            If File.Exists(pOutputFileName) Then File.Delete(pOutputFileName)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' "#REMIXED#" puts the file in a Remixed folder beside the original, e.g.
    ''' C:\Music\Album\a.flac becomes C:\Music\Album\Remixed\a.flac. Otherwise only the immediate
    ''' folder name is mirrored, e.g. D:\Backup plus C:\Music\Album\a.flac becomes
    ''' D:\Backup\Album\a.flac.
    ''' </summary>
    Private Function MakeOutputPaths(pOriginalFullFileName As String, pBackupParentFolder As String) As String
        Dim vOriginalFileName As String
        Dim vOriginalSubFolder As String
        Dim vNewSubFolder As String

        Try
            Dim vFI As New FileInfo(pOriginalFullFileName)
            vOriginalSubFolder = vFI.Directory.FullName
            vOriginalFileName = vFI.Name
            'build a new folder under pBackupParentFolder that mirrors the Music folder
            If pBackupParentFolder = "#REMIXED#" Then
                pBackupParentFolder = Path.Combine(vOriginalSubFolder, "Remixed")
                Try
                    If Directory.Exists(pBackupParentFolder) = False Then
                        Directory.CreateDirectory(pBackupParentFolder)
                    End If
                Catch ex As Exception
                    ' One retry after 300 ms. If that also fails, a message is shown but the path
                    ' is still returned.
                    Threading.Thread.Sleep(300)
                    Try
                        If Directory.Exists(pBackupParentFolder) = False Then
                            Directory.CreateDirectory(pBackupParentFolder)
                        End If
                    Catch ex2 As Exception
                        DevExpress.XtraEditors.XtraMessageBox.Show("Error Creating folder: " & pBackupParentFolder & vbLf & vbCr & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Try
                Return Path.Combine(pBackupParentFolder, vOriginalFileName)
            Else
                If Directory.Exists(pBackupParentFolder) = False Then
                    Directory.CreateDirectory(pBackupParentFolder)
                End If
                ' A file in a drive root has no parent folder, so it goes straight into the backup
                ' folder.
                If vFI.Directory.Parent Is Nothing Then
                    'No parent folder exists, so skip this step
                    vNewSubFolder = pBackupParentFolder 'we have to save the file 
                Else
                    vNewSubFolder = Path.Combine(pBackupParentFolder, vFI.Directory.Name)
                End If
                Try
                    If Directory.Exists(vNewSubFolder) = False Then
                        Directory.CreateDirectory(vNewSubFolder)
                    End If
                Catch ex As Exception
                    Threading.Thread.Sleep(300)
                    Try
                        If Directory.Exists(vNewSubFolder) = False Then
                            Directory.CreateDirectory(vNewSubFolder)
                        End If
                    Catch ex2 As Exception
                        DevExpress.XtraEditors.XtraMessageBox.Show("Error Creating folder: " & vNewSubFolder & vbLf & vbCr & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Try
            End If
            Return Path.Combine(vNewSubFolder, vOriginalFileName)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in MakeOutputPaths: " & pBackupParentFolder & vbLf & vbCr & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' An empty path makes GetFileNamesForConversion return False.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' With no backup folder, the new file replaces the original under the original name. With a
    ''' backup folder, the original stays in place and the new file lives in the backup tree.
    ''' </summary>
    Private Sub CleanUpOutputFile(pWorkingFile As String, pOutputFileName As String, pBackUpOriginalToFolder As String)
        'copy TAGS to the new file and test if -temp must be removed
        Try
            modTagging.CopyTags(pWorkingFile, pOutputFileName, True) 'must be before the temp file name is deleted as con only read once
            'rename the file by removing the -temp from the file name
            If pBackUpOriginalToFolder = "" Then
                ' Tags must already be copied, because they are read from this file.
                File.Delete(pWorkingFile) 'delete the original file
                File.Move(pOutputFileName, pWorkingFile) 'replace the deleted file with the new file
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error CleanUpOutputFile:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub RunExe(pFileName As String, pArguments As String)
        Try
            Using vProcess As New Process()
                'Suppress cmd Window
                vProcess.StartInfo.CreateNoWindow = True
                vProcess.StartInfo.UseShellExecute = False
                'Redirect standard output and standard error
                vProcess.StartInfo.RedirectStandardOutput = True
                vProcess.EnableRaisingEvents = True
                vProcess.StartInfo.RedirectStandardError = True
                vProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, pFileName)
                vProcess.StartInfo.Arguments = pArguments
                vProcess.Start()
                ' Stdout and stderr are redirected but never read here.
                vProcess.WaitForExit()

                vProcess.Close()
                vProcess.Dispose()
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: " & " Sox.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
