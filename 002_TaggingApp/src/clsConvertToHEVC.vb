' Walks a start folder and its direct subfolders and re-encodes video files to HEVC by running
' ffmpeg, mkvmerge and mkvpropedit from the application folder; it can also only refresh MKV
' statistics tags, or extract zip archives in place. ProcessFolders picks a working folder and
' passes the start folder and each non-hidden subfolder to ProcessMediaFilesInDirectory, which
' sends each matching file to ProcessMediaFile. ProcessMediaFile reads codec and scan type, moves
' the source into the working folder, optionally remuxes or deinterlaces, derives bitrate
' arguments, encodes, checks the output size, tags it and moves the MKV back. TempFolder is state
' shared by all of these, and RunExe uses it as every tool's working directory.
' ProcessFoldersForZips walks the same folders with ProcessZipFilesInDirectory and ExtractZips.
Imports System.IO
Imports System.IO.Compression
Imports DevExpress.XtraEditors


Public Class clsConvertToHEVC

    ''' <summary>
    ''' Raised just before each converted file is moved back, with the destination folder in the
    ''' text.
    ''' </summary>
    Public Event ProgreessMsg(pMessage As String)
    ''' <summary>
    ''' Staging folder for all conversions. The folder checks in ProcessFolders and
    ''' ProcessMediaFilesInDirectory overwrite it, and RunExe uses it as the working directory of
    ''' every external program.
    ''' </summary>
    Dim TempFolder As String = "G:\TempHEVC"
    ''' <summary>
    ''' Matched with String.Contains against a file's extension, so the test is case-sensitive
    ''' (".MKV" fails). ".mp4" passes the filter but reaches Case Else in ProcessMediaFile and
    ''' returns False.
    ''' </summary>
    Private mSupportedMovieFileTypes As String = "*.m2ts *.mkv *.vob *.mp4"

    ''' <summary>
    ''' Turns the source's average and maximum video bitrates (Mb/s) into ffmpeg -b:v/-maxrate:v
    ''' text. Examples: average 20, max 30 gives 13.75, rounded to 14, giving "-b:v 13M -maxrate:v
    ''' 14M". Average 0, max 40 gives "-b:v 23M -maxrate:v 24M". Both unknown give the 9M/10M floor.
    ''' </summary>
    Private Function GetVideoBitrateArguments(pMediaFile As IO.FileInfo, pVideoCodec As String, pInterlaced As Boolean) As String

        Dim lBitrateString As String

        Dim lFileinfo = GetMediaVideoBitrate(pMediaFile)

        Dim lBitrateDec As Decimal = lFileinfo.Item1
        Dim lMaxBitrateDec As Decimal = lFileinfo.Item2
        Dim lBitRate As Int32

        ' Zero means no average could be read, so 60% of the maximum is used. CInt rounds halves
        ' to even here, unlike the Round below.
        If lBitrateDec = 0 Then
            lBitRate = CInt(lMaxBitrateDec * 0.6)
        Else
            ' A maximum of 0 (not found) also takes the Else branch. For example, average 25 gives
            ' 16.5, which rounds away from zero to 17.
            If lBitrateDec < lMaxBitrateDec Then
                lBitrateDec = (lBitrateDec + lMaxBitrateDec) * 0.5 * 0.55
            Else
                lBitrateDec = lBitrateDec * 0.66
            End If
            lBitRate = Convert.ToInt32(Math.Round(lBitrateDec, 0, MidpointRounding.AwayFromZero))
        End If
        ' Any target below 9 Mb/s, including the all-zero case, is lifted to 9M average and 10M
        ' maximum.
        If lBitRate < 9 Then
            lBitrateString = "-b:v 9M -maxrate:v 10M"
        Else
            lBitrateString = $"-b:v {(lBitRate - 1)}M -maxrate:v {lBitRate}M"
        End If

        Return lBitrateString
    End Function

    ''' <summary>
    ''' Encodes with CUDA decoding and NVENC HEVC in VBR mode at cq 17, copying audio, subtitles and
    ''' chapters. RunExe blocks until ffmpeg exits, and no result is returned, so callers check the
    ''' output file themselves.
    ''' </summary>
    Private Sub ConvertToHEVC(pInputFileName As String, pOutputFileName As String, pRateArgs As String)

        Dim lFFMpegArguments As String

        ' -y lets ffmpeg overwrite an existing output. The large analyze and probe sizes let it
        ' scan far into big transport streams before choosing streams.
        lFFMpegArguments = "-hide_banner " &
                            "-hwaccel cuda " &
                            "-hwaccel_output_format cuda " &
                            "-analyzeduration 10000M " &
                            "-probesize 10000M  " &
                            "-y "
        ' Paths are wrapped in Chr(34) quotes so names with spaces survive. pRateArgs sits between
        ' a trailing and a leading space, so it needs none of its own.
        lFFMpegArguments &= Space(1) & "-i " & Chr(34) & pInputFileName & Chr(34) &
                            " -c:a copy " &
                            "-c:s copy " &
                            "-map_chapters 0 " &
                            "-c:v:0 hevc_nvenc " &
                            "-preset p7 " &
                            "-tune:v hq " &
                            "-profile:v main " &
                            "-level:v 5.1 " &
                            pRateArgs &
                            " -bufsize 25M " &
                            "-cq:v 17 " &
                            "-rc:v vbr " &
                            "-b_ref_mode middle " &
                            "-spatial-aq 1 " &
                            "-aq-strength 15 " &
                            "-temporal_aq 1 " &
                            "-rc_lookahead 20 " &
                            Chr(34) & pOutputFileName & Chr(34)
        RunExe("ffmpeg.exe", lFFMpegArguments)

    End Sub

    ''' <summary>
    ''' Returns the codec label, whether the first video stream is interlaced, and whether it is
    ''' top-field-first. The codec is normalized to "HEVC" or "VC-1" when the Format contains those,
    ''' otherwise the raw Format is used. "NO VIDEO" is returned when there is no video stream.
    ''' </summary>
    Private Function GetMediaInfo(pMediaFile As IO.FileInfo) As Tuple(Of String, Boolean, Boolean)
        Dim lTopFieldsFirst As Boolean
        Dim lVideoCodec As String
        Dim lInterlaced As Boolean
        Dim lScanType As String
        Dim lScanOrder As String
        Dim lVideoStreamCount As Int32

        Using lMediaInfo As MediaInfo = New MediaInfo(pMediaFile.FullName)

            ' The stream count is read through the first video stream's entry and decides whether
            ' any other video field is queried.
            lVideoStreamCount = GetInt(lMediaInfo.Get_(StreamKind.Visual, 0, "StreamCount", InfoKind.Text, InfoKind.Name))
            lInterlaced = False
            lTopFieldsFirst = False

            If lVideoStreamCount > 0 Then
                lVideoCodec = lMediaInfo.Get_(StreamKind.Visual, 0, "Format", InfoKind.Text, InfoKind.Name)
                lScanType = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "ScanType", InfoKind.Text, InfoKind.Name)).Trim
                ' MBAFF is counted as interlaced so that those streams also take the deinterlacing
                ' path.
                If lScanType = "Interlaced" Or lScanType = "MBAFF" Then
                    lInterlaced = True
                    lScanOrder = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "ScanOrder", InfoKind.Text, InfoKind.Name)).Trim
                    ' Some files report only the text form of the scan order, so that field is the
                    ' fallback.
                    If lScanOrder = "" Then
                        lScanOrder = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "ScanOrder/String", InfoKind.Text, InfoKind.Name)).Trim
                    End If
                    ' Either the short code "TFF" or a descriptive string containing "Top" marks
                    ' top-field-first. Anything else, including empty, leaves it False.
                    If lScanOrder = "TFF" Or lScanOrder.Contains("Top") Then
                        lTopFieldsFirst = True
                    End If
                End If
                If lVideoCodec.Contains("HEVC") Then
                    GetMediaInfo = Tuple.Create("HEVC", lInterlaced, lTopFieldsFirst)
                ElseIf lVideoCodec.Contains("VC-1") Then
                    GetMediaInfo = Tuple.Create("VC-1", lInterlaced, lTopFieldsFirst)
                Else
                    GetMediaInfo = Tuple.Create(lVideoCodec, lInterlaced, lTopFieldsFirst)
                End If
            Else
                GetMediaInfo = Tuple.Create("NO VIDEO", False, lTopFieldsFirst)
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returns (average, maximum) video bitrate in Mb/s. Each value is 0 when MediaInfo has none or
    ''' it cannot be parsed. The average tries three fields in order and stops at the first
    ''' non-empty one.
    ''' </summary>
    Private Function GetMediaVideoBitrate(pMediaFile As IO.FileInfo) As Tuple(Of Decimal, Decimal)
        Dim lBitRateString As String = ""
        Dim lMaxBitRateString As String = ""
        Dim lBitRate As Decimal = 0
        Dim lMaxBitRate As Decimal = 0

        REM open mediainfo for this file
        Using lMediaInfo As MediaInfo = New MediaInfo(pMediaFile.FullName)
            REM look for the bitrate string only returns a value like 226 Kb/s
            lBitRateString = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "BitRate/String", InfoKind.Text, InfoKind.Name)).Trim
            REM If that is no value then try for the Nominal bit rate
            If lBitRateString = "" Then
                lBitRateString = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "BitRate_Nominal/String", InfoKind.Text, InfoKind.Name)).Trim
            End If
            REM If that is no value then try for the old style straight number bit rate
            If lBitRateString = "" Then
                lBitRateString = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "Bitrate", InfoKind.Text, InfoKind.Name)).Trim
            End If

            REM get a maximum bitrate if one exists
            lMaxBitRateString = GetString(lMediaInfo.Get_(StreamKind.Visual, 0, "BitRate_Maximum/String", InfoKind.Text, InfoKind.Name)).Trim


            REM If we have a bitrate remove any spaces from it
            If lBitRateString <> "" Then
                ' Only the average string has its spaces removed; the maximum string is passed on
                ' as read.
                lBitRateString = lBitRateString.Replace(" ", "")
            End If

        End Using

        REM Change the bitrate strings to decimal values
        Try
            ' Parsing errors are swallowed, and the value stays 0, which GetVideoBitrateArguments
            ' treats as unknown.
            lBitRate = GetVideoBitrateDec(lBitRateString)
        Catch ex As Exception
            REM Likely we could not find a bit rate and the "Get Leading Decimal Value" halted on a ""
        End Try
        Try
            ' A missing maximum likewise stays 0, which sends GetVideoBitrateArguments into its
            ' average-only branch.
            lMaxBitRate = GetVideoBitrateDec(lMaxBitRateString)
        Catch ex As Exception
            REM Likely we could not find a bit rate and the "Get Leading Decimal Value" halted on a ""
        End Try

        Return Tuple.Create(lBitRate, lMaxBitRate)


    End Function


    ''' <summary>
    ''' Scales kilobit values to megabits, so "226Kb/s" becomes 0.226. Any string without "kb", such
    ''' as a "Mb/s" value, is taken as already in megabits.
    ''' </summary>
    Private Function GetVideoBitrateDec(pBitrateString As String) As Decimal

        If pBitrateString.ToLower.Contains("kb") Then
            Return GetLeadingDecimal(pBitrateString) * 0.001
        Else
            Return GetLeadingDecimal(pBitrateString)
        End If
    End Function
    ''' <summary>
    ''' Starts a tool found in the application's base directory, with TempFolder as its working
    ''' directory, and blocks the calling thread until it exits. The exit code is never read.
    ''' </summary>
    Private Sub RunExe(pExeName As String, pArguments As String)
        Try
            Using lProcess As Process = New Process
                lProcess.StartInfo.UseShellExecute = True
                lProcess.StartInfo.WorkingDirectory = TempFolder
                lProcess.StartInfo.FileName = System.IO.Path.Combine(AppContext.BaseDirectory, pExeName)
                lProcess.StartInfo.Arguments = pArguments
                lProcess.Start()
                lProcess.WaitForExit()
            End Using
        Catch ex As Exception
            ' A failure to start is shown to the user and swallowed, so the caller carries on and
            ' finds out only through the files that appear or don't.
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program:  Sox.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Contains no Await, so it runs synchronously. Entries are extracted beside the archive, and
    ''' ExtractToDirectory throws if a target file already exists, ending the caller's loop.
    ''' </summary>
    Public Async Function ExtractZips(pZipFile As IO.FileInfo) As Task(Of Boolean)
        Using lArchive As ZipArchive = ZipFile.Open(pZipFile.FullName, ZipArchiveMode.Read)
            lArchive.ExtractToDirectory(pZipFile.Directory.FullName)
        End Using
        Return True
    End Function

    Public Async Function ProcessFolders(pStartFolder As String) As Task(Of Boolean)


        Dim lDirectory As DirectoryInfo
        Dim lDirectories() As DirectoryInfo

        ' The first existing candidate wins, checked in a fixed order.
        ' ProcessMediaFilesInDirectory repeats this so it can also be called directly.
        If IO.Directory.Exists("G:\TempHEVC") Then
            TempFolder = "G:\TempHEVC"
        ElseIf IO.Directory.Exists("D:\HEVC") Then
            TempFolder = "D:\HEVC"
        ElseIf IO.Directory.Exists("C:\Temp") Then
            TempFolder = "C:\Temp"
        Else
            XtraMessageBox.Show("No temp folder exists! Must be one of: 'G:\TempHEVC', 'D:\HEVC' or 'C:\Temp' ", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If


        ' Exit Function here returns the default False, the same result as a missing temp folder.
        If Not IO.Directory.Exists(pStartFolder) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End If

        lDirectory = New DirectoryInfo(pStartFolder)
        REM Process any files in the top directory folder
        Await ProcessMediaFilesInDirectory(lDirectory)


        REM Now process each of the lower level directories
        lDirectories = lDirectory.GetDirectories()
        ' Only immediate subfolders are visited; nothing deeper is searched.
        For Each Directory As DirectoryInfo In lDirectories
            ' Hidden folders and the recycle bin are skipped. `And` evaluates both tests every
            ' time.
            If Not Directory.Attributes.HasFlag(FileAttributes.Hidden) And Directory.Name <> "$RECYCLE.BIN" Then
                Await ProcessMediaFilesInDirectory(Directory)
            End If
        Next Directory
        Return True
    End Function

    ''' <summary>
    ''' Has two modes. With pJustUpdateStats set, it only refreshes statistics tags on MKV files.
    ''' Otherwise it sets TempFolder and converts every supported file, in name order.
    ''' </summary>
    Public Async Function ProcessMediaFilesInDirectory(pDirectory As DirectoryInfo, Optional pJustUpdateStats As Boolean = False) As Task(Of Boolean)

        Dim lDirectory As DirectoryInfo
        Dim lLastWriteTime As DateTime
        Dim lFoundMedia As Boolean

        ' The stats mode does not set TempFolder, so tools run in whatever folder the field
        ' already holds.
        If pJustUpdateStats Then
            lDirectory = pDirectory
            lLastWriteTime = lDirectory.LastWriteTime

            For Each lFile In lDirectory.GetFiles("*.mkv").OrderBy(Function(x) x.Name)
                If mSupportedMovieFileTypes.Contains(lFile.Extension) Then
                    If Await ProcessMediaFile(lFile, pJustUpdateStats) Then
                        lFoundMedia = True
                    End If
                End If
            Next
            ' The folder's timestamp captured before tagging is put back only if at least one file
            ' was tagged.
            If lFoundMedia Then
                lDirectory.LastWriteTime = lLastWriteTime
            End If
            Return True
        End If


        If IO.Directory.Exists("G:\TempHEVC") Then
            TempFolder = "G:\TempHEVC"
        ElseIf IO.Directory.Exists("D:\HEVC") Then
            TempFolder = "D:\HEVC"
        ElseIf IO.Directory.Exists("C:\Temp") Then
            TempFolder = "C:\Temp"
        Else
            XtraMessageBox.Show("No temp folder exists! Must be one of: 'G:\TempHEVC', 'D:\HEVC' or 'C:\Temp' ", "Nothing Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        REM Process any files in the top directory folder
        For Each lFile In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            ' The empty-extension test is needed because Contains("") is always True, so
            ' extensionless files would otherwise pass.
            If lFile.Extension <> "" And mSupportedMovieFileTypes.Contains(lFile.Extension) Then
                ' The per-file result is ignored, so one failed file does not stop the rest.
                Await ProcessMediaFile(lFile, pJustUpdateStats)
            End If
        Next lFile

        Return True

    End Function

    ''' <summary>
    ''' Returns True after a finished conversion or tag update. It returns False for HEVC sources,
    ''' unsupported extensions, and missing or undersized output. Once the source has been moved, a
    ''' False return leaves it and any intermediates in TempFolder.
    ''' </summary>
    Private Async Function ProcessMediaFile(pMediaFile As IO.FileInfo, pJustUpdateStats As Boolean) As Task(Of Boolean)

        Dim lVideoCodec As String
        Dim lTempFile As String
        Dim lVideoBitratesString As String = ""
        Dim lOutputFile As String
        Dim lDeinterlaceFFMpegString As String
        Dim lMKVOutputFileName As String
        Dim lFileLength As Int64
        Dim lDirectory As String
        Dim lMovieHasInterlacedVideoTrack As Boolean
        Dim lMovieHasTopFieldsFirstVideoTrack As Boolean

        lDirectory = pMediaFile.Directory.FullName
        ' The size is taken before the move, for the one-third size check on the encoded output.
        lFileLength = pMediaFile.Length
        lVideoCodec = ""

        ' mkvpropedit rewrites the file, so its write and creation times are saved first and
        ' restored afterwards.
        If pJustUpdateStats Then
            If pMediaFile.Extension = ".mkv" Then
                Dim lTime As DateTime = pMediaFile.LastWriteTime
                Dim lCreationTime As DateTime = pMediaFile.CreationTime
                RunExe("mkvpropedit.exe", Chr(34) & pMediaFile.FullName & Chr(34) & " --add-track-statistics-tags")
                pMediaFile.LastWriteTime = lTime
                pMediaFile.CreationTime = lCreationTime
                Return True
            Else
                Return False
            End If
        End If

        With GetMediaInfo(pMediaFile)
            lVideoCodec = .Item1
            lMovieHasInterlacedVideoTrack = .Item2
            lMovieHasTopFieldsFirstVideoTrack = .Item3
        End With

        lDeinterlaceFFMpegString = "nnedi=weights='nnedi3_weights.bin:field=1'"
        If lMovieHasTopFieldsFirstVideoTrack = False Then
            lDeinterlaceFFMpegString = "nnedi=weights='nnedi3_weights.bin:field=2'"
        End If

        ' bwdif emits one frame per field and deinterlaces every frame. Parity is forced to
        ' top-first only when MediaInfo reported it, otherwise ffmpeg decides.
        Dim lCurrentTime As String = "bwdif=mode=send_field:parity=tff:deint=all"
        If lMovieHasTopFieldsFirstVideoTrack = False Then
            lCurrentTime = "bwdif=mode=send_field:parity=auto:deint=all"
        End If

        ' This bwdif string is the filter both deinterlacing encodes pass to -vf.
        lDeinterlaceFFMpegString = lCurrentTime


        ' HEVC sources are left untouched where they are.
        If lVideoCodec <> "HEVC" Then

            ' For "Movie.m2ts" this gives "Movie-temp.mkv" and "Movie.mkv". For an .mkv source the
            ' final name equals the original, so the result later takes the original's place.
            lTempFile = pMediaFile.Name.Replace(pMediaFile.Extension, "-temp.mkv")
            lMKVOutputFileName = pMediaFile.Name.Replace(pMediaFile.Extension, ".mkv")

            Select Case pMediaFile.Extension
                Case ".m2ts", ".vob"
                    ' Overwrite is True, so a same-named leftover in the staging folder is
                    ' replaced. The original stays in TempFolder after conversion.
                    pMediaFile.MoveTo(IO.Path.Combine(TempFolder, pMediaFile.Name), True)

                    If lMovieHasInterlacedVideoTrack Then
                        REM Then do the deinterlacing

                        REM create an MKV as the starting point

                        lOutputFile = pMediaFile.Name.Replace(pMediaFile.Extension, ".mkv")
                        ' Remuxes into an MKV with the same base name in the staging folder, as
                        ' input for the filtered encode.
                        RunExe("mkvmerge.exe",
                           "--priority highest --output " &
                           Chr(34) & IO.Path.Combine(TempFolder, lOutputFile) & Chr(34) &
                           Space(1) & Chr(34) & IO.Path.Combine(TempFolder, pMediaFile.Name) & Chr(34))
                        ' Fixed pauses separate the steps, even though RunExe has already waited
                        ' for each tool to exit.
                        Await Task.Delay(500)
                        ' The remuxed file gets statistics tags before its bitrate is read next.
                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lOutputFile) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1000)

                        ' DVD sources always get a fixed 7M/8M target in this path; m2ts sources
                        ' get one derived from the remuxed file.
                        If pMediaFile.Extension = ".vob" Then
                            lVideoBitratesString = "-b:v 7M -maxrate:v 8M"
                        Else
                            lVideoBitratesString = GetVideoBitrateArguments(New IO.FileInfo(IO.Path.Combine(TempFolder, lOutputFile)), lVideoCodec, lMovieHasInterlacedVideoTrack)
                        End If

                        ' This encode adds the deinterlace filter, uses cq 16, and omits CUDA
                        ' decoding, subtitle copying and chapter mapping.
                        RunExe("ffmpeg.exe", "-i " & Chr(34) & IO.Path.Combine(TempFolder, lOutputFile) & Chr(34) & " -vf " & Chr(34) & lDeinterlaceFFMpegString & Chr(34) & " -c:a copy -c:v hevc_nvenc -preset p7 -tune:v hq -profile:v main -level:v 5.1 " & lVideoBitratesString & " -bufsize 25M -cq:v 16 -b_ref_mode middle -spatial-aq 1 -aq-strength 15 -temporal_aq 1 -rc_lookahead 20 -y " & Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34))
                        Await Task.Delay(1000)
                        ' No output means ffmpeg failed; the source and remuxed copy remain in
                        ' TempFolder.
                        If Not IO.File.Exists(IO.Path.Combine(TempFolder, lTempFile)) Then
                            Return False
                        End If

                        REM We have file in the temp folder so delete the copy of the mkv
                        IO.File.Delete(IO.Path.Combine(TempFolder, lOutputFile))

                        REM Check the temp file size
                        Dim lNewFileInfo As IO.FileInfo = New IO.FileInfo(IO.Path.Combine(TempFolder, lTempFile))
                        ' Output under a third of the original is rejected. For example, a 30 GB
                        ' source with a 9 GB result gives a ratio of 0.3, so it returns False.
                        If lNewFileInfo.Length = 0 Then
                            Return False
                        ElseIf (lNewFileInfo.Length / lFileLength) < 0.3333 Then
                            Return False
                        End If

                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1000)
                        ' Marks the first audio track as default and sets the segment title to an
                        ' empty value. The quoted "title=" is one argument.
                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & " --edit track:a1 --set flag-default=1 --edit info --set " & Chr(34) & "title=" & Chr(34) & " ")

                        RaiseEvent ProgreessMsg("Copying converted file to: " & lDirectory)
                        ' Overwrites any file of the same name in the source folder.
                        FileIO.FileSystem.MoveFile(IO.Path.Combine(TempFolder, lTempFile), IO.Path.Combine(lDirectory, lMKVOutputFileName), True)
                        Await Task.Delay(10)

                    Else
                        REM Remux to mkv & add statistics tags to track
                        RunExe("mkvmerge.exe",
                               "--priority highest --output " & Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & Space(1) & Chr(34) & IO.Path.Combine(TempFolder, pMediaFile.Name) & Chr(34))
                        Await Task.Delay(500)

                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1000)

                        Dim lNewFileInfo = New IO.FileInfo(IO.Path.Combine(TempFolder, lTempFile))

                        ' In this branch a DVD source also gets a derived bitrate instead of the
                        ' fixed 7M/8M.
                        lVideoBitratesString = GetVideoBitrateArguments(lNewFileInfo, lVideoCodec, lMovieHasInterlacedVideoTrack)

                        REM We now convert to HEVC
                        ConvertToHEVC(IO.Path.Combine(TempFolder, lTempFile), IO.Path.Combine(TempFolder, lMKVOutputFileName), lVideoBitratesString)

                        Await Task.Delay(500)
                        If Not IO.File.Exists(IO.Path.Combine(TempFolder, lMKVOutputFileName)) Then
                            Return False
                        End If
                        Dim lNewFile = New IO.FileInfo(IO.Path.Combine(TempFolder, lMKVOutputFileName))
                        If lNewFile.Length = 0 Then
                            Return False
                        ElseIf (lNewFile.Length / lFileLength) < 0.333 Then
                            Return False
                        End If
                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lMKVOutputFileName) & Chr(34) & " --add-track-statistics-tags ")

                        Await Task.Delay(1500)

                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lMKVOutputFileName) & Chr(34) & " --edit track:a1 --set flag-default=1 --edit info --set " & Chr(34) & "title=" & Chr(34) & " ")

                        Await Task.Delay(1500)

                        RaiseEvent ProgreessMsg("Copying converted file to: " & lDirectory)
                        My.Computer.FileSystem.MoveFile(IO.Path.Combine(TempFolder, lMKVOutputFileName), IO.Path.Combine(lDirectory, lMKVOutputFileName), True)
                        Await Task.Delay(10)

                    End If

                ' An MKV source is tagged and encoded directly, with no remux. The output goes to
                ' -temp.mkv and is then moved back under the original name.
                Case ".mkv"

                    REM Move the original file to the temp folder
                    pMediaFile.MoveTo(IO.Path.Combine(TempFolder, pMediaFile.Name), True)

                    If lMovieHasInterlacedVideoTrack Then
                        REM Add statistics tags to track
                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, pMediaFile.Name) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1000)

                        ' Bitrate is read from the freshly tagged original, now in TempFolder.
                        lVideoBitratesString = GetVideoBitrateArguments(New IO.FileInfo(IO.Path.Combine(TempFolder, pMediaFile.Name)), lVideoCodec, lMovieHasInterlacedVideoTrack)

                        ' Unlike the m2ts/vob deinterlace encode, this one also copies subtitles
                        ' and chapters.
                        RunExe("ffmpeg.exe", "-i " & Chr(34) & IO.Path.Combine(TempFolder, pMediaFile.Name) & Chr(34) & " -vf " & Chr(34) & lDeinterlaceFFMpegString & Chr(34) & " -c:a copy -c:s copy -map_chapters 0 -c:v hevc_nvenc -preset p7 -tune:v hq -profile:v main -level:v 5.1 " & lVideoBitratesString & " -bufsize 25M -cq:v 16 -b_ref_mode middle -spatial-aq 1 -aq-strength 15 -temporal_aq 1 -rc_lookahead 20 -y " & Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34))
                        Await Task.Delay(1000)
                        If Not IO.File.Exists(IO.Path.Combine(TempFolder, lTempFile)) Then
                            Return False
                        End If
                        Dim lNewFileInfo As IO.FileInfo = New IO.FileInfo(IO.Path.Combine(TempFolder, lTempFile))
                        ' The same one-third size rule guards the deinterlaced MKV before it
                        ' replaces anything in the source folder.
                        If lNewFileInfo.Length = 0 Then
                            Return False
                        ElseIf (lNewFileInfo.Length / lFileLength) < 0.3333 Then
                            Return False
                        End If

                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1000)

                        RaiseEvent ProgreessMsg("Copying converted file to: " & lDirectory)
                        FileIO.FileSystem.MoveFile(IO.Path.Combine(TempFolder, lTempFile), IO.Path.Combine(lDirectory, lMKVOutputFileName), True)
                        Await Task.Delay(10)

                    Else
                        REM Add statistics tags to track
                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, pMediaFile.Name) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(200)

                        Dim lNewFileInfo = New IO.FileInfo(IO.Path.Combine(TempFolder, pMediaFile.Name))

                        lVideoBitratesString = GetVideoBitrateArguments(lNewFileInfo, lVideoCodec, lMovieHasInterlacedVideoTrack)

                        If lVideoBitratesString = "" Then Return False

                        REM  We have enough info to convert now
                        ConvertToHEVC(IO.Path.Combine(TempFolder, pMediaFile.Name), IO.Path.Combine(TempFolder, lTempFile), lVideoBitratesString)
                        Await Task.Delay(200)

                        RunExe("mkvpropedit.exe", Chr(34) & IO.Path.Combine(TempFolder, lTempFile) & Chr(34) & " --add-track-statistics-tags ")
                        Await Task.Delay(1500)

                        RaiseEvent ProgreessMsg("Copying converted file to: " & lDirectory)
                        ' Moves the result under the original name into the source folder,
                        ' overwriting any existing file there.
                        FileIO.FileSystem.MoveFile(IO.Path.Combine(TempFolder, lTempFile), IO.Path.Combine(lDirectory, lMKVOutputFileName), True)
                        Await Task.Delay(10)

                    End If

                ' Reached by .mp4 and any other extension; the file has not been moved at this
                ' point.
                Case Else
                    Return False
            End Select

            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same one-level walk as ProcessFolders but for zip archives, and it needs no staging folder.
    ''' A missing start folder returns the default False.
    ''' </summary>
    Public Async Function ProcessFoldersForZips(pStartFolder As String) As Task(Of Boolean)


        Dim lDirectory As DirectoryInfo
        Dim lDirectories() As DirectoryInfo

        If Not IO.Directory.Exists(pStartFolder) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End If

        lDirectory = New DirectoryInfo(pStartFolder)
        REM Process any files in the top directory folder
        Await ProcessZipFilesInDirectory(lDirectory)


        REM Now process each of the lower level directories
        lDirectories = lDirectory.GetDirectories()
        For Each Directory As DirectoryInfo In lDirectories
            ' Hidden folders and the recycle bin are skipped here as in the media walk.
            If Not Directory.Attributes.HasFlag(FileAttributes.Hidden) And Directory.Name <> "$RECYCLE.BIN" Then
                Await ProcessZipFilesInDirectory(Directory)
            End If
        Next Directory
        Return True
    End Function


    Public Async Function ProcessZipFilesInDirectory(pDirectory As DirectoryInfo, Optional pJustUpdateStats As Boolean = False) As Task(Of Boolean)

        For Each lFile In pDirectory.GetFiles("*.zip").OrderBy(Function(x) x.Name)
            ' Lets the UI process pending messages between archives, since each extraction blocks
            ' the calling thread.
            Application.DoEvents()
            ' An extraction exception propagates, ending this folder and the whole walk.
            Await ExtractZips(lFile)
        Next lFile
        Return True

    End Function


End Class
