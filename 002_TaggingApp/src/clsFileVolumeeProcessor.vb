' Measures the peak level of audio files by running ffmpeg's astats filter and parsing its report,
' and writes ReplayGain track and album tags for a whole folder through bs1770gain. Files are
' queued with AddFile as AlbumSongFile entries. ProcessFolderFilesPeakVolume then measures each
' one with GetMaxPeakVolumeAsync, which runs ffmpeg on a background task, captures its standard
' error through RunExeAndGeOutput and extracts the value with GetPeakLevel. The measured peaks are
' written back into the shared list and folded into a running folder maximum. Both external
' programs are resolved beside the application, and failures are reported in a message box rather
' than thrown.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports DevExpress.XtraEditors

Public Class clsFileVolumeeProcessor

    Public Structure AlbumSongFile
        ''' <summary>
        ''' Filled in by ProcessFolderFilesPeakVolume, rounded to two decimals of dB; it stays 0
        ''' until then.
        ''' </summary>
        Public File As FileInfo
        Public PeakVolume As Decimal
    End Structure

    Private _TempFolder As String = ""
    Private _FolderFiles As List(Of AlbumSongFile)
    ''' <summary>
    ''' Seeded at -50, so the folder maximum never reports below -50 even if every file measures
    ''' quieter.
    ''' </summary>
    Private _FolderFilesMaxPeakVolume As Double = -50
    Private _TargetPeakGain As Double = 0

    Public Sub New()
        _TempFolder = GetDecoderTempFolder()
        _FolderFiles = New List(Of AlbumSongFile)
    End Sub

    Public Property TargetPeakGain As String
        Get
            Return CStr(_TargetPeakGain)
        End Get
        Set(value As String)
            ' The string is converted to Double implicitly on assignment and turned back into text
            ' with CStr on read.
            _TargetPeakGain = value
        End Set
    End Property

    Public Sub AddFile(pFileName As String)
        Try
            _FolderFiles.Add(New AlbumSongFile With {.File = New FileInfo(pFileName), .PeakVolume = 0})
        Catch ex As Exception
            XtraMessageBox.Show("Error adding File to FileVolumeProcessor: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function RunExe(pFileName As String, pArguments As String) As String
        Dim lOutput As String = ""
        Try
            Dim psi As New ProcessStartInfo() With {
                .FileName = Path.Combine(AppContext.BaseDirectory, pFileName),
                .Arguments = pArguments,
                .CreateNoWindow = True,
                .WindowStyle = ProcessWindowStyle.Hidden,
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .StandardOutputEncoding = System.Text.Encoding.UTF8
            }

            Using process As New Process()
                process.StartInfo = psi
                process.Start()
                ' Standard error is drained asynchronously with no handler, so its output is
                ' discarded but cannot fill the pipe and block the child while standard output is
                ' read to the end.
                process.BeginErrorReadLine()

                lOutput = process.StandardOutput.ReadToEnd()
                process.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lOutput
    End Function

    Private Function RunExeAndGeOutput(pFileName As String, pArguments As String) As String
        Dim lOutput As String = ""
        Try
            Dim psi As New ProcessStartInfo() With {
                .FileName = Path.Combine(AppContext.BaseDirectory, pFileName),
                .Arguments = pArguments,
                .CreateNoWindow = True,
                .WindowStyle = ProcessWindowStyle.Hidden,
                .UseShellExecute = False,
                .RedirectStandardOutput = True,
                .RedirectStandardError = True,
                .StandardOutputEncoding = System.Text.Encoding.UTF8
           }

            Using process As New Process()
                process.StartInfo = psi
                process.Start()
                ' This mirrors RunExe with the streams swapped, because ffmpeg prints its filter
                ' reports on standard error. Draining stdout keeps the child from stalling.
                process.BeginOutputReadLine()

                lOutput = process.StandardError.ReadToEnd()
                process.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pFileName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lOutput
    End Function

    Private Function GetPeakLevel(pOutput As String) As Single
        Try
            If pOutput = "" Then Return 0

            Dim line As String
            Using sr As New StringReader(pOutput)
                While sr.Peek <> -1
                    line = sr.ReadLine.ToString.Trim
                    ' Only the overall astats line qualifies. For "[Parsed_astats_0 @ 01] Peak
                    ' level dB: -3.455", splitting on ":" leaves " -3.455" in words(1), which
                    ' rounds away from zero to -3.46.
                    If line.StartsWith("[Parsed_astats") AndAlso line.Contains("Peak level dB:") Then
                        Dim words As String() = line.Split(":")
                        Return Convert.ToSingle(Math.Round(GetDecimal(words(1).Trim), 2, MidpointRounding.AwayFromZero))
                    End If
                End While
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetPeakLevel: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached for empty output, when no line matches, or after an error, so all three yield 0.
        Return 0
    End Function

    Public Function GetDecimal(value As Object) As Decimal
        Try
            ' Handle null or DBNull
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return 0D ' 0D instructs the compiler to treat it as a Decimal literal
            End If

            ' Use a fixed culture (en-US) to ensure deterministic parsing
            ' This prevents comma/decimal point confusion across different locales
            Dim invariantCulture As New CultureInfo("en-US")

            ' Convert the value to Decimal using the typeCode and IFormatProvider
            Return CType(Convert.ChangeType(value, GetType(Decimal), invariantCulture), Decimal)
        Catch
            ' Handle exceptions (e.g., invalid format)
            Return 0D
        End Try
    End Function

    ''' <summary>
    ''' Callers cannot await this Sub; control returns to them at the first Await, so the peaks are
    ''' incomplete until the loop finishes.
    ''' </summary>
    Public Async Sub ProcessFolderFilesPeakVolume()
        For i As Integer = 0 To _FolderFiles.Count - 1
            Dim zFile As AlbumSongFile = _FolderFiles(i)
            zFile.PeakVolume = Await GetMaxPeakVolumeAsync(zFile.File.FullName)
            ' AlbumSongFile is a structure, so zFile is a copy; writing it back at index i is what
            ' stores the measured peak in the list.
            _FolderFiles(i) = zFile
            _FolderFilesMaxPeakVolume = Math.Max(_FolderFilesMaxPeakVolume, zFile.PeakVolume)
        Next

        Await Task.Delay(10)
    End Sub

    Public Async Function ApplyReplayGainToFolderFiles(pFolder As String, Optional pFileTypeMatch As String = "*.*") As Task(Of Boolean)
        Dim lProcs As Integer = 2
        Dim lCpuCores As Integer = Environment.ProcessorCount
        ' Chooses the thread count in steps: 2 below four cores, then 4, 8 or 12. For example, 6
        ' cores gives 4 and 16 cores gives 12.
        If lCpuCores >= 4 Then lProcs = 4
        If lCpuCores >= 8 Then lProcs = 8
        If lCpuCores >= 12 Then lProcs = 12
        Dim lArguments As String = "--replaygain --threads=" & lProcs & " --track-tags --album-tags """ & Path.Combine(pFolder, pFileTypeMatch) & """ --overwrite"
        Dim lTask As New Task(Sub() RunExe("bs1770gain.exe", lArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        lTask.Start()
        ' The tool runs on a long-running task so the caller's thread stays free. True is returned
        ' whatever the outcome, with errors only shown by RunExe.
        Await lTask
        Return True

    End Function


    Public Async Function GetMaxPeakVolumeAsync(pInputFile As String) As Task(Of Decimal)
        Dim lPeakVolume As String = ""

        ' A missing file yields 0, which ProcessFolderFilesPeakVolume then folds into the folder
        ' maximum like a real measurement.
        If Not File.Exists(pInputFile) Then Return 0

        ' The lambda assigns the captured lPeakVolume, and that value is read only after the task
        ' is awaited. "-f null -" decodes without writing output, and measure_perchannel=none
        ' limits the report to the overall peak.
        Dim lTask As New Task(Sub() lPeakVolume = RunExeAndGeOutput("ffmpeg.exe", "-hide_banner -ignore_length true -i """ & pInputFile & """ -af astats=measure_overall=Peak_level:measure_perchannel=none -f null -"), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask

        Return GetPeakLevel(lPeakVolume)
    End Function

End Class
