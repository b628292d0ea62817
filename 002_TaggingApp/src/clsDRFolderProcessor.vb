' Measures the dynamic range (DR) of the audio files in a folder and reads or writes a text log
' that lists per-track and album DR values. ImportDRfromDRFile first looks for a DR line in
' foo_dr.txt or mmh_dr.txt; failing that, or when forced, it calls GetDRFromFolderfiles. That
' function measures the files in parallel and collects the results in _FolderFileStats and
' _AlbumDR, then calls CreateDRFileForAlbum. CreateDRFileForAlbum writes the header, the track
' lines, the footer and optional channel levels, in that order, and only the header creates the
' file while the others append. The folder's last-write time is saved first and put back after
' each successful read or measurement.
Imports System.IO
Imports System.Threading
Imports DevExpress.XtraEditors

Public Class clsDRFolderProcessor
    ''' <summary>
    ''' Lock that serialises the parallel measuring tasks when they update the shared totals and the
    ''' file-stats list. It has no As clause, so it is typed Object.
    ''' </summary>
    Private oDRLock = New Object()
    ''' <summary>
    ''' Filled by the measuring tasks in the order they finish, not in name order. The writers read
    ''' it, and entry 0 supplies the footer's format values.
    ''' </summary>
    Private _FolderFileStats As New List(Of clsFileStats)

    ''' <summary>
    ''' Album DR as text, reset to "0" when a measurement starts and then replaced by the rounded
    ''' average of the track DRs.
    ''' </summary>
    Private _AlbumDR As String = ""
#Region " Reading/Writing DR file "
    ''' <summary>
    ''' Writes mmh_dr.txt into the folder of the first collected track. It requires at least one
    ''' entry in _FolderFileStats, which its caller checks.
    ''' </summary>
    Private Sub CreateDRFileForAlbum()
        Dim DRFile As String = ""
        Dim tAlbumArtist As String = ""
        Dim tAlbum As String = ""
        Dim tCodec As String = ""

        Try
            ' Entry 0 is the first track to finish measuring, so this may not be the
            ' alphabetically first file.
            Dim FileName As String = _FolderFileStats(0).FileName

            Dim fi As New IO.FileInfo(FileName)
            DRFile = IO.Path.Combine(fi.DirectoryName, "mmh_dr.txt")

            ' FLAC, DSF and WAV get a fixed codec name; every other extension is resolved by
            ' inspecting the file's audio stream.
            Select Case fi.Extension.ToLower
                Case ".flac"
                    tCodec = "FLAC"
                Case ".dsf"
                    tCodec = "DSF"
                Case ".wav"
                    tCodec = "WAVE"
                Case Else
                    tCodec = modUtils.GetDefaultAudioStreamCodec(FileName)
            End Select


            modUtils.GetArtistAndAlbumName(FileName, tAlbumArtist, tAlbum)

            If IO.File.Exists(DRFile) Then
                IO.File.Delete(DRFile)
            End If


            WriteHeaderToDRFile(DRFile, tAlbumArtist, tAlbum)
            WriteTracksToDRFile(DRFile)
            ' Sample rate, channels, bit depth and bitrate all come from entry 0 alone, so a
            ' folder with mixed formats shows that one track's values.
            WriteFooterToDRFile(DRFile, Me._FolderFileStats.Count.ToString, _AlbumDR, _FolderFileStats(0).Samplerate, _FolderFileStats(0).NumberOfChannels, _FolderFileStats(0).BitDepth, _FolderFileStats(0).BitRate, tCodec)
            ' The per-channel block is optional and goes after the footer because each writer
            ' appends to the end of the file.
            If gSaveChannelLevelsToDRFile = True Then
                WriteTracksLevelsToDRFile(DRFile)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in Exporting DR file (CreateDRFileForAlbum): " & DRFile & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the converted sample rate alone when the bit depth is blank, otherwise
    ''' "bitdepth/rate" joined with a slash.
    ''' </summary>
    Private Function GetCombinedBitDepthAndSampleRate(pBitDepth As String, pSampleRate As String)
        If pBitDepth.Trim = "" Then
            Return modUtils.ConvertTokHz(pSampleRate)
        Else
            Return String.Format("{0}/{1}", pBitDepth, modUtils.ConvertTokHz(pSampleRate))
        End If
    End Function

    ''' <summary>
    ''' Starts a new log by writing the title, the log date, the "Analyzed" artist/album line and
    ''' the column heading for the track table.
    ''' </summary>
    Private Sub WriteHeaderToDRFile(pDRFileName As String, pArtist As String, pAlbum As String)
        Try
            If IO.File.Exists(pDRFileName) Then
                IO.File.Delete(pDRFileName)
            End If

            ' This StreamWriter opens without append and truncates the file; the later writers
            ' open with append set to True so they add after this header.
            Using sw As New StreamWriter(pDRFileName)
                sw.WriteLine("foobar2000 1.6.6 / Dynamic Range Meter 1.1.1 compatible (Music Media Helper created)")
                ' Month and day are written without zero padding.
                sw.WriteLine("log date: " & Now.Year & "-" & Now.Month & "-" & Now.Day)
                sw.Write(Environment.NewLine)
                sw.WriteLine("--------------------------------------------------------------------------------")
                sw.WriteLine("Analyzed: " & pArtist & " / " & pAlbum)
                sw.WriteLine("--------------------------------------------------------------------------------")
                sw.Write(Environment.NewLine)
                sw.WriteLine("DR         Peak         RMS     Duration Track")
                sw.WriteLine("--------------------------------------------------------------------------------")
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteHeaderToDRFile: " & pDRFileName & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one table line per track, sorted by file name without path, so the order does not
    ''' depend on which task finished first.
    ''' </summary>
    Private Sub WriteTracksToDRFile(pDRFileName As String)
        Dim culture As New Globalization.CultureInfo("en-US")


        Try
            Using sw As New StreamWriter(pDRFileName, True)
                For Each FileStat As clsFileStats In _FolderFileStats.OrderBy(Function(bi) bi.FileNameOnlyNoPath)
                    ' DR12         -0.00 dB     -12.22 dB    6:05.336 Absolution Call
                    Dim tDR As String = "DR" & FileStat.DR
                    ' Rounds to two places with halves away from zero, then swaps a comma for a
                    ' dot so locales with a decimal comma still write a dot; for example, -12.2
                    ' becomes "-12.20 dB".
                    Dim tOverAllPeak As String = (Math.Round(FileStat.OverAllPeak, 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") & " dB"
                    Dim tOverAllRMS As String = (Math.Round(FileStat.OverAllRMS, 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") & " dB"
                    Dim tduration As String = FileStat.Duration
                    Dim tFileName As String = FileStat.FileNameOnlyNoPath
                    ' The DR field is left-aligned in 6 characters, and peak, RMS and duration are
                    ' right-aligned in 12, 12 and 10. Right-aligned values longer than their width
                    ' are not cut, so they shift later columns. A ". " in the name becomes "-", so
                    ' "01. Intro.flac" is written as "01-Intro.flac".
                    sw.WriteLine(FixedLengthStringL(tDR, 6) & FixedLengthStringR(tOverAllPeak, 12) & FixedLengthStringR(tOverAllRMS, 12) & FixedLengthStringR(tduration, 10) & " " & tFileName.Replace(". ", "-"))
                Next
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTracksToDRFile: " & pDRFileName & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' For each track, sorted like the table, writes a block of per-channel peak, RMS and DR
    ''' values. Channel headings count from 1, while the lists are read from index 0 up to
    ''' NumberOfChannels - 1. An exception inside the loop shows a message and stops the rest of the
    ''' block.
    ''' </summary>
    Private Sub WriteTracksLevelsToDRFile(pDRFileName As String)
        Dim culture As New Globalization.CultureInfo("en-US")
        Try
            Using sw As New StreamWriter(pDRFileName, True)
                For Each FileStat As clsFileStats In _FolderFileStats.OrderBy(Function(bi) bi.FileNameOnlyNoPath)
                    sw.WriteLine("--------------------------------------------------------------------------------")
                    sw.WriteLine("Statistics for: " & FileStat.FileNameOnlyNoPath)
                    sw.WriteLine("Duration:       " & FileStat.Duration)
                    sw.WriteLine("Dynamic Range:  DR" & FileStat.DR)
                    sw.Write(Environment.NewLine)
                    ' Twelve spaces line up with the 12-character row labels below, and each
                    ' channel column is 13 characters wide.
                    sw.Write("            ")
                    For ccn As Integer = 1 To FileStat.NumberOfChannels
                        sw.Write(FixedLengthStringR("Channel " & ccn, 13))
                    Next
                    sw.Write(Environment.NewLine)
                    sw.Write(FixedLengthStringL("Peak Value:", 12))
                    For ccn As Integer = 0 To FileStat.NumberOfChannels - 1
                        Dim tOverAllPeakCH As String = (Math.Round(GetDecimal(FileStat.PeakList(ccn)), 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") & " dB"
                        sw.Write(FixedLengthStringR(tOverAllPeakCH, 13))
                    Next
                    sw.Write(Environment.NewLine)
                    sw.Write(FixedLengthStringL("Avg RMS:", 12))
                    For ccn As Integer = 0 To FileStat.NumberOfChannels - 1
                        Dim tRMSCH As String = (Math.Round(GetDecimal(FileStat.RMSList(ccn)), 2, MidpointRounding.AwayFromZero)).ToString("0.00").Replace(",", ".") & " dB"
                        sw.Write(FixedLengthStringR(tRMSCH, 13))
                    Next
                    sw.Write(Environment.NewLine)
                    sw.Write(FixedLengthStringL("DR channel:", 12))
                    For ccn As Integer = 0 To FileStat.NumberOfChannels - 1
                        Dim tDRch As Decimal = GetDecimal(FileStat.DRList(ccn))
                        Dim tDRPeakCH As String = ""
                        ' Channel DR is shown only when it lies strictly between 0 and 30 and the
                        ' channel peak is above -30 dB; otherwise the column is blank. For
                        ' example, a DR of 8.5 with a peak of -0.1 rounds to "DR9".
                        If tDRch > 0 And tDRch < 30 And GetDecimal(FileStat.PeakList(ccn)) > -30 Then
                            tDRPeakCH = "DR" & Math.Round(tDRch, MidpointRounding.AwayFromZero).ToString
                        Else
                            tDRPeakCH = ""
                        End If

                        sw.Write(FixedLengthStringR(tDRPeakCH, 13))
                    Next

                    sw.Write(Environment.NewLine)


                Next

                sw.Write(Environment.NewLine)

            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTracksLevelsToDRFile: " & pDRFileName & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing, DBNull and any value that fails to convert all yield 0. Parsing uses the en-US
    ''' culture, so "12.5" is read as twelve and a half on any machine.
    ''' </summary>
    Private Function GetDecimal(value As Object) As Decimal
        Try
            If value Is Nothing OrElse value Is DBNull.Value Then
                Return Nothing
            End If

            Return Convert.ToDouble(value, New Globalization.CultureInfo("en-US"))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Pads on the right and then cuts to the exact width, so ("DR12", 6) gives "DR12" plus two
    ''' spaces.
    ''' </summary>
    Private Function FixedLengthStringL(ByVal pIn As String, ByVal pLength As Integer) As String
        'return string of fixed length
        'such that (return.Length = pLength), guaranteed
        Return pIn.PadRight(pLength).Substring(0, pLength)
    End Function

    ''' <summary>
    ''' For example, ("-0.50 dB", 12) gives four spaces followed by the eight characters.
    ''' </summary>
    Private Function FixedLengthStringR(ByVal pIn As String, ByVal pLength As Integer) As String
        'return string padded on the left to at least pLength
        Return pIn.PadLeft(pLength)
    End Function


    ''' <summary>
    ''' Appends the summary block. Colons are removed from the DR value, and the sample rate and
    ''' bitrate get " Hz" and " kbps" suffixes.
    ''' </summary>
    Private Sub WriteFooterToDRFile(pDRFileName As String, pNoOfTracks As String, pDR As String, pSampeRate As String, pChannels As String, pBits As String, pBitrate As String, pCodec As String)
        Try
            Using sw As New StreamWriter(pDRFileName, True)
                sw.WriteLine("--------------------------------------------------------------------------------")
                sw.Write(Environment.NewLine)
                sw.WriteLine("Number of tracks:  " & pNoOfTracks)
                sw.WriteLine("Official DR value: DR" & pDR.Replace(":", ""))
                sw.WriteLine("Samplerate:        " & pSampeRate & " Hz")
                sw.WriteLine("Channels:          " & pChannels)
                sw.WriteLine("Bits per sample:   " & pBits)
                sw.WriteLine("Bitrate:           " & pBitrate & " kbps")
                sw.WriteLine("Codec:             " & pCodec)
                sw.WriteLine("================================================================================")
                sw.Write(Environment.NewLine)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteFooterToDRFile: " & pDRFileName & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the album DR as text. A forced call always measures the media. Otherwise it tries
    ''' foo_dr.txt, then mmh_dr.txt, and measures the media only when mmh_dr.txt is absent. A
    ''' missing folder, or logs without a DR line, give "".
    ''' </summary>
    Public Async Function ImportDRfromDRFile(pDirectory As DirectoryInfo, Optional pForceReadDRFromMedia As Boolean = False) As Task(Of String)
        Dim tFooFile As String = IO.Path.Combine(pDirectory.FullName, "foo_dr.txt")
        Dim tmmhFile As String = IO.Path.Combine(pDirectory.FullName, "mmh_dr.txt")
        Dim tFileDR As String = ""
        ' Saved before any file is read or created so the folder's timestamp can be put back
        ' before returning.
        Dim tLastWriteDirectoryTime As DateTime = pDirectory.LastWriteTime
        Dim oTask As Task(Of String)
        Dim tAlbumDR As String

        ' The forced path ignores existing logs and always adds the "DR" prefix, so a failed
        ' measurement returns "DR0".
        If pForceReadDRFromMedia AndAlso pDirectory.Exists Then
            oTask = GetDRFromFolderfiles(pDirectory)
            tFileDR = Await oTask

            ' Reset Lastwrite after processing
            pDirectory.LastWriteTime = tLastWriteDirectoryTime
            Return "DR" & tFileDR
        Else
            If pDirectory.Exists Then
                If IO.File.Exists(tFooFile) Then ' foobar2000 file
                    Try
                        Dim tLine As String
                        Using sr As New StreamReader(tFooFile)
                            Do While sr.Peek <> -1
                                tLine = sr.ReadLine
                                ' Matched without regard to case; 18 is the length of "official dr
                                ' value:". The remainder is returned exactly as written, with no
                                ' prefix added.
                                If tLine.ToLower.StartsWith("official dr value:") Then
                                    pDirectory.LastWriteTime = tLastWriteDirectoryTime
                                    Return tLine.Substring(18).Trim
                                End If
                            Loop
                        End Using
                    Catch ex As Exception

                    End Try
                End If

                ' tFileDR is still empty here because the foo_dr.txt path returns directly, so
                ' this branch depends only on whether mmh_dr.txt exists.
                If tFileDR = "" And IO.File.Exists(tmmhFile) Then ' Music Media Helper file
                    Try
                        Dim tLine As String
                        Using sr As New StreamReader(tmmhFile)
                            Do While sr.Peek <> -1
                                tLine = sr.ReadLine
                                ' Unlike the foo_dr.txt check, this match is case-sensitive.
                                If tLine.StartsWith("Official DR value:") Then
                                    tFileDR = tLine.Substring(18).Trim
                                    pDirectory.LastWriteTime = tLastWriteDirectoryTime
                                    ' Adds the prefix only when it is missing, so both "DR12" and
                                    ' "12" give "DR12".
                                    If tFileDR.Contains("DR") Then
                                        Return tFileDR
                                    Else
                                        Return ("DR" & tFileDR)
                                    End If
                                End If
                            Loop
                        End Using
                    Catch ex As Exception

                    End Try
                Else
                    ' Not at this point -> read from media files
                    Try
                        ' Measuring also writes a fresh mmh_dr.txt whenever at least one track was
                        ' collected.
                        oTask = GetDRFromFolderfiles(pDirectory)
                        tAlbumDR = Await oTask
                        pDirectory.LastWriteTime = tLastWriteDirectoryTime

                        Dim tdr As String = "DR" & tAlbumDR

                        Return tdr
                    Catch ex As Exception

                    End Try
                End If

            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Collects the audio files by extension and measures up to BundlerNumber of them at once. It
    ''' fills the shared list, computes the album DR, writes the log, and returns the album DR
    ''' without a prefix.
    ''' </summary>
    Private Async Function GetDRFromFolderfiles(pDirectory As DirectoryInfo) As Task(Of String)
        Dim _FormatList As String
        ' Reset first so that a run where nothing is measured returns "0".
        _AlbumDR = "0"
        Dim tFileList As New List(Of String)

        _FormatList = ".flac *.mka .m4a .dsf .dff .dts .mp3 .aac .ape .wav .w64 .wv .wavpack .wma .ogg .aiff .mkv .vob .mp4"

        ' An anonymous type with non-Key properties is mutable, which lets every task lambda add
        ' to the same totals under oDRLock.
        Dim DRAlbumWrapper As New With {
            .AlbumDR = CSng(0),
            .TrackCount = 0
        }
        If pDirectory.Exists Then
            Try
                ' The natural name order sets the order in which tasks start, not the order in
                ' which they finish.
                For Each fi As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name, Nothing)
                    ' The list text is split into whole extensions with "*" removed, so ".mka"
                    ' matches even though it is written as "*.mka".
                    If _FormatList.Replace("*", "").Split(" "c).Contains(fi.Extension.ToLower) Then
                        tFileList.Add(fi.FullName)
                    End If
                Next
                '
                ' Determine a number of simultaneous processes
                '
                Dim ParCount As Integer = Environment.ProcessorCount ' We have a number of processors
                ' With fewer than 4 processors the limit is 2; it is 4 for 4 or 5, 6 for 6 or 7,
                ' and 8 for 8 or more.
                Dim BundlerNumber As Integer = 2     ' Number of files processing in parallel

                If ParCount >= 4 Then BundlerNumber = 4
                If ParCount >= 6 Then BundlerNumber = 6
                If ParCount >= 8 Then BundlerNumber = 8
                ' End of number determining

                Dim tasks As New List(Of Task)
                Dim semaphore As New SemaphoreSlim(BundlerNumber) ' Limit to 'BundlerNumber' simultaneous files reading

                For Each oFilename In tFileList
                    Dim filename = oFilename  ' Save for closure

                    ' Waiting before each task starts keeps at most BundlerNumber files in
                    ' progress at any time.
                    Await semaphore.WaitAsync()

                    tasks.Add(Task.Run(
                Async Function()
                    Try

                        Dim tFileStat As New clsFileStats
                        tFileStat.FileName = filename

                        Dim oDRMeter As New clsDRMeter
                        ' The DR meter and the audio-stats reader each read the file separately;
                        ' the per-channel DR list is copied from the meter afterwards.
                        Await oDRMeter.GetDRFromFile(filename, True)
                        Await tFileStat.GetAudioStatsFromFile(filename)

                        tFileStat.DRList = oDRMeter.ChannelDRList
                        SyncLock oDRLock
                            ' The tasks run on pool threads, so the float sum, the count and the
                            ' non-thread-safe List are changed only inside the lock.
                            DRAlbumWrapper.AlbumDR += GetInt(tFileStat.DR)
                            DRAlbumWrapper.TrackCount += 1
                            _FolderFileStats.Add(tFileStat)
                        End SyncLock

                    Catch
                    Finally
                        ' A failing file is silently skipped, so it is neither counted nor listed,
                        ' and its slot is still released here so waiting files can start.
                        semaphore.Release()
                    End Try
                End Function))
                Next
                ' All tasks must finish before the totals are read, otherwise the average would
                ' miss tracks still being measured.
                Await Task.WhenAll(tasks)

                ' Album DR is the sum of track DRs divided by the number of tracks measured, rounded
                ' half away from zero. For example, tracks of DR11, DR12 and DR12 give 35 / 3 =
                ' 11.67, which becomes "12".
                If DRAlbumWrapper.TrackCount > 0 Then
                    _AlbumDR = Math.Round(DRAlbumWrapper.AlbumDR / DRAlbumWrapper.TrackCount, MidpointRounding.AwayFromZero).ToString()
                End If

                ' The log is written only when at least one track's stats were collected.
                If _FolderFileStats.Count > 0 Then
                    CreateDRFileForAlbum()
                End If

                Return _AlbumDR

            Catch ex As Exception
                ' An error outside the tasks, such as failing to list the folder, gives "0".
                Return "0"
            End Try

        Else
            Return "0"
        End If
    End Function


End Class
