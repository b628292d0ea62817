' Runs an external remix of an audio file and keeps the per-channel child controls in step with
' measured levels and gains. GetFileNamesForConversion, helped by MakeOutputPaths, works out the
' input, temporary output and backup paths. RunExeAndSetChannelVolumes launches sox.exe with a
' remix argument string. While it runs, OnErrorReceived turns its standard-error progress lines
' into UpdateProgressBar events. UpdateFFmpegOutput copies the shared _PeakList and _RMSList
' values into the child controls through GetDecimal. SetGainTargets and the gain label's
' double-click write Gain values back into the controls held in _ChannelControls.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports FlacLibSharp
Imports MMH
Imports VelsaVo

Partial Public Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl


    ''' <summary>
    ''' Pushes the measured peak and RMS level of each channel into the matching child control, with
    ''' list index n-1 going to channel n, and swallows any exception raised while the updates are
    ''' being queued.
    ''' </summary>
    Private Sub UpdateFFmpegOutput()
        Try
            ' Runs once per entry in _PeakList. _RMSList must hold at least as many entries,
            ' because the same index is read from both lists. Entries beyond the 24th match no
            ' Case and are skipped.
            For i As Integer = 1 To _PeakList.Count()
                Select Case i
                    Case 1
                        ' The lambda reads _PeakList(0) only when the queued delegate runs, not
                        ' when it is queued. A list changed in between therefore shows its newer
                        ' value.
                        UctrlChannelVolume1.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume1.Peak = GetDecimal(_PeakList(0))))
                        UctrlChannelVolume1.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume1.RMS = GetDecimal(_RMSList(0))))
                    Case 2
                        UctrlChannelVolume2.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume2.Peak = GetDecimal(_PeakList(1))))
                        UctrlChannelVolume2.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume2.RMS = GetDecimal(_RMSList(1))))
                    Case 3
                        UctrlChannelVolume3.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume3.Peak = GetDecimal(_PeakList(2))))
                        UctrlChannelVolume3.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume3.RMS = GetDecimal(_RMSList(2))))
                    Case 4
                        UctrlChannelVolume4.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume4.Peak = GetDecimal(_PeakList(3))))
                        UctrlChannelVolume4.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume4.RMS = GetDecimal(_RMSList(3))))
                    Case 5
                        UctrlChannelVolume5.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume5.Peak = GetDecimal(_PeakList(4))))
                        UctrlChannelVolume5.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume5.RMS = GetDecimal(_RMSList(4))))
                    Case 6
                        UctrlChannelVolume6.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume6.Peak = GetDecimal(_PeakList(5))))
                        UctrlChannelVolume6.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume6.RMS = GetDecimal(_RMSList(5))))
                    Case 7
                        UctrlChannelVolume7.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume7.Peak = GetDecimal(_PeakList(6))))
                        UctrlChannelVolume7.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume7.RMS = GetDecimal(_RMSList(6))))
                    Case 8
                        UctrlChannelVolume8.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume8.Peak = GetDecimal(_PeakList(7))))
                        UctrlChannelVolume8.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume8.RMS = GetDecimal(_RMSList(7))))
                    Case 9
                        UctrlChannelVolume9.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume9.Peak = GetDecimal(_PeakList(8))))
                        UctrlChannelVolume9.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume9.RMS = GetDecimal(_RMSList(8))))
                    Case 10
                        UctrlChannelVolume10.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume10.Peak = GetDecimal(_PeakList(9))))
                        UctrlChannelVolume10.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume10.RMS = GetDecimal(_RMSList(9))))
                    Case 11
                        UctrlChannelVolume11.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume11.Peak = GetDecimal(_PeakList(10))))
                        UctrlChannelVolume11.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume11.RMS = GetDecimal(_RMSList(10))))
                    Case 12
                        UctrlChannelVolume12.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume12.Peak = GetDecimal(_PeakList(11))))
                        UctrlChannelVolume12.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume12.RMS = GetDecimal(_RMSList(11))))
                    Case 13
                        UctrlChannelVolume1.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume13.Peak = GetDecimal(_PeakList(12))))
                        UctrlChannelVolume1.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume13.RMS = GetDecimal(_RMSList(12))))
                    Case 14
                        UctrlChannelVolume2.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume14.Peak = GetDecimal(_PeakList(13))))
                        UctrlChannelVolume2.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume14.RMS = GetDecimal(_RMSList(13))))
                    Case 15
                        UctrlChannelVolume3.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume15.Peak = GetDecimal(_PeakList(14))))
                        UctrlChannelVolume3.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume15.RMS = GetDecimal(_RMSList(14))))
                    Case 16
                        UctrlChannelVolume4.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume16.Peak = GetDecimal(_PeakList(15))))
                        UctrlChannelVolume4.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume16.RMS = GetDecimal(_RMSList(15))))
                    Case 17
                        UctrlChannelVolume5.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume17.Peak = GetDecimal(_PeakList(16))))
                        UctrlChannelVolume5.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume17.RMS = GetDecimal(_RMSList(16))))
                    Case 18
                        UctrlChannelVolume6.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume18.Peak = GetDecimal(_PeakList(17))))
                        UctrlChannelVolume6.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume18.RMS = GetDecimal(_RMSList(17))))
                    Case 19
                        UctrlChannelVolume7.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume19.Peak = GetDecimal(_PeakList(18))))
                        UctrlChannelVolume7.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume19.RMS = GetDecimal(_RMSList(18))))
                    Case 20
                        UctrlChannelVolume8.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume20.Peak = GetDecimal(_PeakList(19))))
                        UctrlChannelVolume8.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume20.RMS = GetDecimal(_RMSList(19))))
                    Case 21
                        UctrlChannelVolume9.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume21.Peak = GetDecimal(_PeakList(20))))
                        UctrlChannelVolume9.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume21.RMS = GetDecimal(_RMSList(20))))
                    Case 22
                        UctrlChannelVolume10.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume22.Peak = GetDecimal(_PeakList(21))))
                        UctrlChannelVolume10.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume22.RMS = GetDecimal(_RMSList(21))))
                    Case 23
                        UctrlChannelVolume11.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume23.Peak = GetDecimal(_PeakList(22))))
                        UctrlChannelVolume11.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume23.RMS = GetDecimal(_RMSList(22))))
                    Case 24
                        UctrlChannelVolume12.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume24.Peak = GetDecimal(_PeakList(23))))
                        UctrlChannelVolume12.BeginInvokeSafe(New MethodInvoker(Sub() UctrlChannelVolume24.RMS = GetDecimal(_RMSList(23))))
                End Select
            Next
            ' The repaint is requested right after the updates are queued, so it can run before
            ' some of the queued Peak and RMS assignments have been applied.
            Invalidate()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Handles each line the child process writes to standard error. Lines starting with "In:" are
    ''' parsed as progress. "Pk lev dB" and "RMS lev dB" lines are recognised but trigger no action,
    ''' and empty or null lines are skipped.
    ''' </summary>
    Private Sub OnErrorReceived(ByVal sender As Object, ByVal xout As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(xout.Data) Then

            ' Takes the four characters after "In:" and trims a trailing percent sign. For example
            ' "In:45.3%..." gives "45.3", which CInt turns into 45, and "In:100%..." gives "100".
            If xout.Data.StartsWith("In:") Then
                Try
                    RaiseEvent UpdateProgressBar(CInt(xout.Data.Substring(3, 4).TrimEnd("%"c)))
                Catch ex As Exception
                    ' Any parse failure, including a line too short for Substring(3, 4), is
                    ' reported as 100 percent rather than being dropped.
                    RaiseEvent UpdateProgressBar(100)
                End Try

            ElseIf xout.Data.StartsWith("Pk lev dB") Then

            ElseIf xout.Data.StartsWith("RMS lev dB") Then

            End If

        End If
    End Sub

    ''' <summary>
    ''' Responds to ShowMarqueProgressBar by setting the marquee text and making the bar visible.
    ''' Both changes are queued to the bar's UI thread with BeginInvoke, and any exception is
    ''' ignored.
    ''' </summary>
    Private Sub sUpdateProgressBar(pValue As Integer, pText As String) Handles Me.ShowMarqueProgressBar
        Try
            MarqueeProgressBarControl1.BeginInvoke(Sub() MarqueeProgressBarControl1.Text = pText)
            MarqueeProgressBarControl1.BeginInvoke(Sub() MarqueeProgressBarControl1.Visible = True)

            ' Pumps pending window messages so the queued text and visibility changes can be
            ' painted before the caller continues.
            Application.DoEvents()

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Turns a level value into a Decimal rounded to two places. Nothing, DBNull, values that
    ''' cannot be converted and values below -120 all return 0.
    ''' </summary>
    Private Function GetDecimal(value As Object) As Decimal
        ' Setting the result first means the empty Catch block still returns 0 when conversion
        ' throws.
        GetDecimal = 0
        Try
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return 0
            End If

            ' Conversion uses the _cult culture, and midpoints round away from zero. For example
            ' -3.455 becomes -3.46 and is kept, -120 is also kept, while -135.2 falls through to
            ' the check below and becomes 0.
            GetDecimal = Math.Round(Convert.ToDecimal(value, _cult), 2, MidpointRounding.AwayFromZero)

            ' Values below -120dB are set to zero
            If GetDecimal < -120 Then
                GetDecimal = 0
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Runs sox.exe from the application's base directory on pFileName, writing to pOutputFileName
    ''' with the given remix arguments. It blocks until the process exits. A failure to start or run
    ''' the tool is shown to the user in a message box and not rethrown.
    ''' </summary>
    Private Sub RunExeAndSetChannelVolumes(pFileName As String, pOutputFileName As String, pChannelVolArguments As String)

        Try

            Using soxProcess As New Process()
                soxProcess.StartInfo.CreateNoWindow = True
                soxProcess.StartInfo.UseShellExecute = False
                soxProcess.StartInfo.RedirectStandardOutput = True
                soxProcess.EnableRaisingEvents = True
                soxProcess.StartInfo.RedirectStandardError = True

                ' The handler is attached before Start so that no early progress line is missed.
                ' It is detached after the process exits.
                AddHandler soxProcess.ErrorDataReceived, AddressOf OnErrorReceived

                ' The path is wrapped in quotes so that a base directory containing spaces still
                ' resolves to one file name.
                soxProcess.StartInfo.FileName = $"""{Path.Combine(System.AppContext.BaseDirectory,
                                                                  "sox.exe")}"""

                ' Both file names are quoted, and pChannelVolArguments is appended unquoted after
                ' "remix", so the caller must supply it already formatted as separate arguments.
                soxProcess.StartInfo.Arguments = $"-S ""{pFileName}"" ""{pOutputFileName}"" remix {pChannelVolArguments}"

                soxProcess.Start()
                ' Asynchronous reading of standard error has to begin after Start. Standard output
                ' is then read to the end synchronously before WaitForExit, so neither redirected
                ' pipe can fill up and stall the process.
                soxProcess.BeginErrorReadLine()
                soxProcess.StandardOutput.ReadToEnd()
                soxProcess.WaitForExit()

                ' Unsubscribe from the ErrorDataReceived event handler.
                RemoveHandler soxProcess.ErrorDataReceived, AddressOf OnErrorReceived

            End Using


        Catch ex As Exception
            ' Only the exception message is shown. The caller gets no return value, so it cannot
            ' tell from this method whether the output file was produced.
            XtraMessageBox.Show($"Error running external program:  Sox.exe {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Fills the ByRef path outputs for one conversion and returns True only when they are usable.
    ''' It returns False when no backup path could be built, when the output path is too long, or on
    ''' any exception.
    ''' </summary>
    Private Function GetFileNamesForConversion(pFileName As String,
                                               pBackUpOriginalToFolder As String,
                                               ByRef pWorkingFile As String,
                                               ByRef pOutputFileName As String,
                                               ByRef pOriginalFolder As String,
                                               ByRef pFileExtension As String) As Boolean

        ' Note pFileName is the full name of the file to be converted with folder
        ' pBackUpOriginalToFolder is the parent folder of where the original file will be backed up to
        ' pWorkingFile is the temporary input file name (the sox conversion input file) and is also the files destination after the conversion is complete
        ' pOutputFileName is the temporary name of the output file, used while Sox performs the conversion
        ' pOriginalFolder is the folder the original file is located in
        ' pFileExtension is the original files file extension 
        Try

            ' FileInfo does not require the file to exist, so the folder, name and extension come
            ' purely from the path text.
            Dim fInfo As New IO.FileInfo(pFileName)

            pOriginalFolder = fInfo.Directory.FullName
            Dim fname As String = fInfo.Name
            Dim lFileExtension As String = fInfo.Extension

            pFileExtension = lFileExtension

            'If the BackupOriginalToFolder has a value, then the original file will be moved to that folder
            'and the output file will be moved into the original folder, once the conversion is complete
            If pBackUpOriginalToFolder <> "" Then
                'Output file will be a temporary file to be renamed at the end of Conversion
                'to the original file's name
                'Working file will be the new name of original file within Original's folder
                pWorkingFile = pFileName
                ' With a backup folder given, the output path comes from MakeOutputPaths, which
                ' may also create folders. An empty result from it means an error was already
                ' shown.
                pOutputFileName = MakeOutputPaths(pFileName, pBackUpOriginalToFolder)
                If pOutputFileName = "" Then
                    Return False
                End If

            Else
                pWorkingFile = pFileName
                ' Without a backup folder, the output sits beside the original. For example
                ' D:\Music\Album\track.flac gives D:\Music\Album\track-temp.flac.
                pOutputFileName = Path.Combine(pOriginalFolder,
                                            Path.GetFileNameWithoutExtension(pFileName) & "-temp" & lFileExtension)

            End If

            ' The length check runs before any existing file is deleted, so an over-long path
            ' leaves the disk untouched.
            If pOutputFileName.Length > MAX_PATH Then
                XtraMessageBox.Show("Warning: File path length exceeds Windows Max_Path:" & vbCrLf &
                                "MMH cannot process the file",
                            "Error",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                Return False
            End If

            'Delete any existing temp file as it must not exist before performing the next step
            If File.Exists(pOutputFileName) Then
                ' The delete also applies in the backup and "#REMIXED#" cases, where the output
                ' path is the final destination. A file already there with the same name is
                ' removed.
                File.Delete(pOutputFileName)
            End If

            Return True

        Catch ex As Exception
            ' A delete that fails, for example on a locked file, ends up here and is reported only
            ' as False.
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Builds the destination path for a file and creates the folders it needs. It returns the full
    ''' path, or "" after showing an error if an unexpected exception occurs.
    ''' </summary>
    Private Function MakeOutputPaths(pOriginalFullFileName As String,
                                 pBackupParentFolder As String) As String

        'Function returns the full file path name
        'Folder and file are created if it does not exist

        Try
            Dim fInfo As New IO.FileInfo(pOriginalFullFileName)

            Dim lOriginalFolder As String = fInfo.Directory.FullName
            Dim fname As String = fInfo.Name

            ' "#REMIXED#" is a marker value rather than a real folder. It sends output to a
            ' Remixed subfolder of the original's folder, so D:\Music\Album\track.flac becomes
            ' D:\Music\Album\Remixed\track.flac.
            If pBackupParentFolder = "#REMIXED#" Then
                'Output will be to Remixed folder
                pBackupParentFolder = Path.Combine(lOriginalFolder, "Remixed")

                Try
                    If Not Directory.Exists(pBackupParentFolder) Then
                        Directory.CreateDirectory(pBackupParentFolder)
                    End If
                Catch ex As Exception
                    ' A failed folder creation is retried once after 300 ms. If the retry also
                    ' fails, an error is shown but the path is still returned, so later steps can
                    ' fail on a missing folder.
                    Thread.Sleep(300)
                    Try
                        If Not Directory.Exists(pBackupParentFolder) Then
                            Directory.CreateDirectory(pBackupParentFolder)
                        End If
                    Catch exx As Exception
                        XtraMessageBox.Show("Error Creating folder: " _
                                        & pBackupParentFolder & vbLf & vbCr & ex.Message, "Error",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
                    End Try

                End Try

                Return Path.Combine(pBackupParentFolder, fname)
            End If

            ' Creating the backup parent folder is not retried. A failure here goes to the outer
            ' Catch and returns "".
            If Not Directory.Exists(pBackupParentFolder) Then
                Directory.CreateDirectory(pBackupParentFolder)
            End If

            Dim lp As String
            ' A file in a root folder has no parent folder name to keep, so it goes directly into
            ' the backup folder. For example, with backup folder E:\Backup, D:\track.flac becomes
            ' E:\Backup\track.flac.
            If fInfo.Directory.Parent Is Nothing Then
                lp = pBackupParentFolder
            Else
                ' Only the original's immediate folder name is kept. With backup folder E:\Backup,
                ' D:\Music\Album\track.flac becomes E:\Backup\Album\track.flac.
                lp = Path.Combine(pBackupParentFolder, fInfo.Directory.Name)
            End If

            Try
                If Not Directory.Exists(lp) Then
                    'For backup, folder names are added to, so no folder name conflict
                    Directory.CreateDirectory(lp)
                End If
            Catch ex As Exception
                Thread.Sleep(300)
                Try
                    If Not Directory.Exists(lp) Then
                        Directory.CreateDirectory(lp)
                    End If
                Catch exx As Exception
                    XtraMessageBox.Show("Error Creating folder: " _
                                    & lp & vbLf & vbCr & ex.Message, "Error",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error)
                End Try

            End Try

            'Leave file name unchanged when backing up file
            Return Path.Combine(lp, fname)

        Catch ex As Exception
            XtraMessageBox.Show("Error in MakeOutputPaths: " & pBackupParentFolder & vbLf & vbCr & ex.Message, "Error",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Error)
            ' An empty string is the failure signal that GetFileNamesForConversion checks for.
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Recalculates every channel's gain from its current Peak, RMS and Gain, using the front,
    ''' centre, LFE and side targets. The new values are written back into the controls by position.
    ''' </summary>
    Public Sub SetGainTargets(pFrontGain As Decimal,
                              pCentreGain As Decimal,
                              pLFEGain As Decimal,
                              pSideGain As Decimal,
                              pUseIndividualChannelTargets As Boolean)

        Dim lChVols As New clsChannelVolumes()

        lChVols.UseIndividualChannelTargets = pUseIndividualChannelTargets

        Dim i As Integer = 0
        For Each lCont In _ChannelControls
            ' Channels are named C1, C2 and so on in the order of _ChannelControls. The write-back
            ' below assumes clsChannelVolumes keeps that same order and count.
            lChVols.Channels.Add(New ChannelVolume() With {.ChannelName = "C" & CStr(i + 1),
                                                           .Peak = _ChannelControls(i).Peak,
                                                           .RMS = _ChannelControls(i).RMS,
                                                           .Gain = _ChannelControls(i).Gain})
            i += 1
        Next

        ' The values read back from lChVols.Channels after this call are what end up on screen.
        lChVols.CalculateGainTargets(pFrontGain, pCentreGain, pLFEGain, pSideGain)

        ' The copy is by index, so Channels must hold at least as many entries as
        ' _ChannelControls.
        For i = 0 To _ChannelControls.Count - 1
            _ChannelControls(i).Gain = lChVols.Channels(i).Gain
        Next
        Invalidate()


    End Sub

    ''' <summary>
    ''' Double-clicking the gain label sets every channel's gain to 0 and then repaints the control.
    ''' </summary>
    Private Sub LabelControl3_Click(sender As Object, e As EventArgs) Handles lblGain.DoubleClick
        For i As Integer = 0 To _ChannelControls.Count - 1
            _ChannelControls(i).Gain = 0
        Next
        Invalidate()


    End Sub


End Class
