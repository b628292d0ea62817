' Helpers that both programs (TaggingApp and PriraVan) share.
Partial Public Module modUtils
    ' ---- helpers that PriraVan and TaggingApp call ----

    ''' <summary>Longest full path name Windows accepts without the long-path prefix.</summary>
    Public Const MAX_PATH As Integer = 260

    ''' <summary>A media file picked for decoding or converting, with the audio stream chosen in it.</summary>
    Public Structure FileToProcess
        Public FullFileName As String
        Public SelectedStream As Integer
        Public NoOfChapters As Integer
        Public BitDepth As String
        Public StreamType As String
    End Structure

    ''' <summary>
    ''' The folder a file or folder dialog should open at: the nearest existing folder of pPath, or
    ''' its parent folder when pPath ends with "ForceParentDir" (several folders were picked). "" when none exists.
    ''' </summary>
    Public Function GetInitialDirectory(ByVal pPath As String) As String
        If String.IsNullOrWhiteSpace(pPath) Then Return ""
        Dim lPath As String = pPath.Trim
        If lPath.EndsWith("ForceParentDir") Then
            lPath = IO.Path.GetDirectoryName(lPath.Substring(0, lPath.Length - "ForceParentDir".Length).TrimEnd(IO.Path.DirectorySeparatorChar, "\"c))
        End If
        Do While Not String.IsNullOrEmpty(lPath)
            If IO.Directory.Exists(lPath) Then Return lPath
            lPath = IO.Path.GetDirectoryName(lPath)
        Loop
        Return ""
    End Function

    ''' <summary>
    ''' When pPath is a folder, the files in it and its subfolders whose extension is in
    ''' pExtensions ("*.wav *.w64", "*.mkv;*.mka" or "ALL"); otherwise an empty list.
    ''' </summary>
    Public Function GetFilesIfDraggedObjectIsFolder(ByVal pPath As String, ByVal pExtensions As String) As List(Of String)
        Dim lFiles As New List(Of String)
        If Not IO.Directory.Exists(pPath) Then Return lFiles
        For Each lFile As String In IO.Directory.EnumerateFiles(pPath, "*", IO.SearchOption.AllDirectories).OrderBy(Function(f) f)
            Dim lExtension As String = IO.Path.GetExtension(lFile).ToLower
            If pExtensions = "ALL" OrElse (lExtension <> "" AndAlso pExtensions.ToLower.Contains(lExtension)) Then lFiles.Add(lFile)
        Next
        Return lFiles
    End Function

    ''' <summary>The folder (created when missing) decoders write their intermediate files to; "" when it cannot be made.</summary>
    Public Function GetDecoderTempFolder() As String
        Try
            Dim lFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MMHDecoderTemp")
            IO.Directory.CreateDirectory(lFolder)
            Return lFolder
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>True when the drive holding pFolder has at least pBytesNeeded bytes free (or its free space cannot be read).</summary>
    Public Function CheckIsEnoughDriveSpace(ByVal pBytesNeeded As Long, ByVal pFolder As String, ByVal pShowMessage As Boolean) As Boolean
        Try
            Dim lFullPath As String = IO.Path.GetFullPath(pFolder)
            Dim lDrive As IO.DriveInfo = IO.DriveInfo.GetDrives().Where(Function(d) d.IsReady AndAlso lFullPath.StartsWith(d.RootDirectory.FullName, StringComparison.OrdinalIgnoreCase)).
                OrderByDescending(Function(d) d.RootDirectory.FullName.Length).FirstOrDefault
            If lDrive Is Nothing OrElse lDrive.AvailableFreeSpace >= pBytesNeeded Then Return True
            If pShowMessage Then MsgBox("Not enough free space on " & lDrive.Name & ": " & (pBytesNeeded \ 1048576) & " MB needed, " & (lDrive.AvailableFreeSpace \ 1048576) & " MB free.", MsgBoxStyle.Exclamation)
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>Number of chapters MediaInfo finds in the file's menu stream; 0 without chapters or on any error.</summary>
    Public Function GetNumberOfChapters(ByVal pFilePath As String) As Integer
        Try
            Using MI As New MediaInfo(pFilePath)
                Dim lBegin As String = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                If lBegin = "" Then Return 0
                Return CInt(MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)) - CInt(lBegin)
            End Using
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>The name without the characters Windows does not allow in a file name.</summary>
    Public Function RemoveIllegalFileNameCharacters(ByVal pFileName As String) As String
        Return pFileName.Replace("<", "").Replace(">", "").Replace(":", "").Replace("/", "").Replace("\", "").Replace("|", "").Replace("?", "").Replace("*", "").Replace("""", "")
    End Function

    ' ---- helpers that TaggingApp calls; generic, they use no program type ----

    ''' <summary>Work folder for conversions under the temp folder; created when missing.</summary>
    Public Function GetConversionTempFolder() As String
        Dim lFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MMHConversionTemp")
        IO.Directory.CreateDirectory(lFolder)
        Return lFolder
    End Function

    ''' <summary>
    ''' The dropped paths, each folder that yields files (see GetFilesIfDraggedObjectIsFolder)
    ''' replaced by those files; other paths are kept.
    ''' </summary>
    Public Function GetFilesIfDraggedObjectsAreFolders(ByVal pPaths As IEnumerable(Of String), ByVal pExtensions As String) As String()
        Return pPaths.SelectMany(Function(lDropped) GetFilesIfDraggedObjectIsFolder(lDropped, pExtensions).DefaultIfEmpty(lDropped)).ToArray
    End Function

    Public Function GetFilesIfDraggedObjectsAreFoldersAsync(ByVal pPaths As IEnumerable(Of String), ByVal pExtensions As String) As Task(Of String())
        Return Task.Run(Function() GetFilesIfDraggedObjectsAreFolders(pPaths, pExtensions))
    End Function

    ''' <summary>Audio duration (else general duration) in seconds; 0 on failure.</summary>
    Public Function GetMediaFileDurationInSeconds(ByVal pMusicFile As String) As Decimal
        Return GetMediaFileDurationInMllliSeconds(pMusicFile) * 0.001D
    End Function

    ''' <summary>Audio duration (else general duration) in milliseconds; 0 on failure.</summary>
    Public Function GetMediaFileDurationInMllliSeconds(ByVal pMusicFile As String) As Long
        Try
            Using MI As New MediaInfo(pMusicFile)
                Dim lDuration As Decimal = GetDecimal(MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))
                If lDuration = 0 Then lDuration = GetDecimal(MI.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))
                Return CLng(lDuration)
            End Using
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>Index of the audio stream flagged Default (0 when none is).</summary>
    Public Function GetDefaultAudioStream(ByVal pFileName As String) As Integer
        Try
            Using MI As New MediaInfo(pFileName)
                Dim lCount As Integer = GetInt(MI.Get_(StreamKind.General, 0, "AudioCount", InfoKind.Text, InfoKind.Name))
                For i As Integer = 0 To lCount - 1
                    If MI.Get_(StreamKind.Audio, i, "Default", InfoKind.Text, InfoKind.Name) = "Yes" Then Return i
                Next
            End Using
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>Format of the default audio stream, e.g. "FLAC".</summary>
    Public Function GetDefaultAudioStreamCodec(ByVal pFileName As String) As String
        Try
            Dim lStream As Integer = GetDefaultAudioStream(pFileName)
            Using MI As New MediaInfo(pFileName)
                Return MI.Get_(StreamKind.Audio, lStream, "Format", InfoKind.Text, InfoKind.Name)
            End Using
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>True when MediaInfo finds a video stream.</summary>
    Public Function DoesMediaHaveVideoStream(ByVal pFileName As String) As Boolean
        Try
            Using MI As New MediaInfo(pFileName)
                Return GetInt(MI.Get_(StreamKind.General, 0, "VideoCount", InfoKind.Text, InfoKind.Name)) > 0
            End Using
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>"48000" gives "48kHz", "44100" gives "44.1kHz"; text that is no number comes back as it is.</summary>
    Public Function ConvertTokHz(ByVal pSampleRate As String) As String
        Dim lRate As Decimal
        If Not Decimal.TryParse(GetString(pSampleRate).Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, lRate) Then Return GetString(pSampleRate)
        Return (lRate / 1000D).ToString("0.###", Globalization.CultureInfo.InvariantCulture) & "kHz"
    End Function

    ''' <summary>Bits per second as text in kb/s, e.g. 1411200 gives "1411 kb/s"; "" for 0.</summary>
    Public Function ConvertBitrateString(ByVal pBitrate As Long) As String
        If pBitrate <= 0 Then Return ""
        Return Math.Round(pBitrate / 1000).ToString & " kb/s"
    End Function

    ''' <summary>CUE time "mm:ss:ff" (or "hh:mm:ss:ff"; 75 frames a second) in milliseconds.</summary>
    Public Function GetMilliSecondsFromHHMMSSFF(ByVal pTime As String) As Long
        Dim lParts() As String = GetString(pTime).Trim.Split(":"c)
        Dim lMs As Double = 0
        If lParts.Length >= 3 Then
            lMs = GetInt(lParts(lParts.Length - 1)) * 1000.0 / 75.0
            lMs += GetInt(lParts(lParts.Length - 2)) * 1000.0
            lMs += GetInt(lParts(lParts.Length - 3)) * 60000.0
            If lParts.Length >= 4 Then lMs += GetInt(lParts(lParts.Length - 4)) * 3600000.0
        End If
        Return CLng(lMs)
    End Function

    ''' <summary>Seconds as a CUE index time "mm:ss:ff" (minutes may pass 59).</summary>
    Public Function GetTimeFromSecsInCueFileFormatWithFrames(ByVal pSeconds As Double) As String
        Dim lWhole As Integer = CInt(Math.Floor(pSeconds))
        Dim lFrames As Integer = Math.Min(74, CInt(Math.Floor((pSeconds - lWhole) * 75)))
        Return (lWhole \ 60).ToString.PadLeft(2, "0"c) & ":" & (lWhole Mod 60).ToString.PadLeft(2, "0"c) & ":" & lFrames.ToString.PadLeft(2, "0"c)
    End Function

    ''' <summary>Milliseconds as "hh:mm:ss.fff".</summary>
    Public Function ConvertSecondstoFormattedString(ByVal pMilliSeconds As Long) As String
        Return TimeSpan.FromMilliseconds(pMilliSeconds).ToString("hh\:mm\:ss\.fff")
    End Function

    ''' <summary>A time span as "hh:mm:ss.ffffff" (hours may pass 23).</summary>
    Public Function ConvertStartTimeToStringWithHours(ByVal pTime As TimeSpan) As String
        Return Math.Floor(pTime.TotalHours).ToString.PadLeft(2, "0"c) & pTime.ToString("\:mm\:ss\.ffffff")
    End Function

    ''' <summary>A play time in milliseconds (MediaInfo's Duration, or a CUE track's end minus start) in whole seconds, as #EXTINF wants.</summary>
    Public Function ConvertPlayTimeInMilliSeconds(ByVal pPlayTime As String) As String
        Return CLng(Math.Round(GetDouble(pPlayTime) / 1000)).ToString
    End Function

    ''' <summary>"D:\Music\a.flac" gives "\Music\a.flac".</summary>
    Public Function RemoveDriveLetter(ByVal pPath As String) As String
        If GetString(pPath).Length >= 2 AndAlso pPath(1) = ":"c Then Return pPath.Substring(2)
        Return GetString(pPath)
    End Function

    ''' <summary>The number at the start of the text, e.g. "226.5Kb/s" gives 226.5.</summary>
    Public Function GetLeadingDecimal(ByVal pText As String) As Decimal
        Dim lMatch = Text.RegularExpressions.Regex.Match(GetString(pText).Trim, "^\d+([.,]\d+)?")
        Return If(lMatch.Success, Decimal.Parse(lMatch.Value.Replace(",", "."), Globalization.CultureInfo.InvariantCulture), 0D)
    End Function

    ''' <summary>Removes the characters Windows disallows in file names; a double quote becomes an apostrophe.
    ''' With pKeepPathSeparators the backslash and a drive colon stay.</summary>
    Public Function RemoveIllegalCharacters(ByVal pInput As String, Optional ByVal pKeepPathSeparators As Boolean = False) As String
        Dim lOut As String = GetString(pInput).Replace("<", "").Replace(">", "").Replace("/", "").Replace("|", "").Replace("?", "").Replace("*", "").Replace("""", "'")
        If pKeepPathSeparators Then Return If(lOut.Length > 2, lOut.Substring(0, 2) & lOut.Substring(2).Replace(":", ""), lOut)
        Return lOut.Replace(":", "").Replace("\", "")
    End Function

    Public Function DoesStringStartWithANumber(ByVal pText As String) As Boolean
        Return GetString(pText).Length > 0 AndAlso Char.IsDigit(pText(0))
    End Function

    ''' <summary>When every non-empty line starts with a number, the leading numbers are removed from each line.</summary>
    Public Function RemoveLeadingNumbersIfAllTextStartWithANumber(ByVal pText As String) As String
        Dim lLines() As String = GetString(pText).Replace(vbCrLf, vbLf).Split(ChrW(10))
        If Not lLines.Where(Function(l) l.Trim <> "").All(Function(l) DoesStringStartWithANumber(l.Trim)) Then Return pText
        Return String.Join(vbCrLf, lLines.Select(Function(l) If(l.Trim = "", l, RemoveLeadingNumbers(l.Trim))))
    End Function

    ''' <summary>Removes text in round or square brackets, e.g. "Album (Remastered) [2CD]" gives "Album".</summary>
    Public Function RemoveBracketedText(ByVal pText As String) As String
        Return Text.RegularExpressions.Regex.Replace(GetString(pText), "\s*(\([^)]*\)|\[[^\]]*\])", "").Trim
    End Function

    Public Function RemoveBracketedTextFromString(ByVal pText As String) As String
        Return RemoveBracketedText(pText)
    End Function

    ''' <summary>"Title 03" gives "Title".</summary>
    Public Function RemoveTrailingDigits(ByVal pText As String) As String
        Return GetString(pText).TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c).TrimEnd
    End Function

    ''' <summary>The year in brackets in a folder name, e.g. "Album (1999)" gives "1999".</summary>
    Public Function GetYearFromStringWithBrackets(ByVal pText As String) As String
        Dim lAlbum As String = "", lYear As String = ""
        GetYearWithinBrackets(GetString(pText), lAlbum, lYear)
        Return lYear
    End Function

    ''' <summary>"Artist - Title (Year)" gives artist and title.</summary>
    Public Sub GetArtistAndTitleFromFileFolderName(ByVal pName As String, ByRef pArtist As String, ByRef pTitle As String)
        Dim lYear As String = ""
        GetArtistTitleAndYearFromFileFolderName(pName, pArtist, pTitle, lYear)
    End Sub

    ''' <summary>Album artist (else artist) and album from the file's tags; else from the folder name "Artist - Album".</summary>
    Public Sub GetArtistAndAlbumName(ByVal pFileName As String, ByRef pArtist As String, ByRef pAlbum As String)
        pArtist = "" : pAlbum = ""
        Try
            Using lFile = TagLib.File.Create(pFileName)
                pArtist = GetString(If(lFile.Tag.FirstAlbumArtist, lFile.Tag.FirstPerformer))
                pAlbum = GetString(lFile.Tag.Album)
            End Using
        Catch ex As Exception
        End Try
        If pArtist.Trim = "" OrElse pAlbum.Trim = "" Then
            Dim lArtist As String = "", lAlbum As String = ""
            GetArtistAndTitleFromFileFolderName(New IO.FileInfo(pFileName).Directory.Name, lArtist, lAlbum)
            If pArtist.Trim = "" Then pArtist = GetString(lArtist)
            If pAlbum.Trim = "" Then pAlbum = GetString(lAlbum)
        End If
    End Sub

    ''' <summary>The text cut or padded with spaces to pLength characters.</summary>
    Public Function FixedLengthString(ByVal pIn As String, ByVal pLength As Integer) As String
        Return GetString(pIn).PadRight(pLength).Substring(0, pLength)
    End Function

    ''' <summary>Runs a program, waits for it and returns its exit code (-1 when it cannot start).</summary>
    Public Function RunProcessAndWait(ByVal pApplication As String, ByVal pArguments As String) As Integer
        Try
            Using lProcess As New Process
                lProcess.StartInfo = New ProcessStartInfo(pApplication, pArguments) With {.UseShellExecute = False, .CreateNoWindow = True}
                lProcess.Start()
                lProcess.WaitForExit()
                Return lProcess.ExitCode
            End Using
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>Runs a command line whose first word is the (possibly quoted) program path; returns the exit code.</summary>
    Public Function ExecuteFFMpegCommand(ByVal pCommandLine As String) As Integer
        Dim lLine As String = GetString(pCommandLine).Trim
        Dim lExe As String = lLine, lArgs As String = ""
        If lLine.StartsWith("""") AndAlso lLine.IndexOf(""""c, 1) > 0 Then
            lExe = lLine.Substring(1, lLine.IndexOf(""""c, 1) - 1)
            lArgs = lLine.Substring(lLine.IndexOf(""""c, 1) + 1).Trim
        ElseIf lLine.Contains(" ") Then
            lExe = lLine.Substring(0, lLine.IndexOf(" "c))
            lArgs = lLine.Substring(lLine.IndexOf(" "c) + 1)
        End If
        Return RunProcessAndWait(lExe, lArgs)
    End Function
    ''' <summary>The album DR from the folder's foo_dr.txt (foobar2000) or mmh_dr.txt ("Official DR value:" line, "DR" prefixed); "" when neither has one.</summary>
    Public Function ImportDRfromFileOld(ByVal pDirectory As IO.DirectoryInfo) As String
        Try
            For Each lName As String In {"foo_dr.txt", "mmh_dr.txt"}
                Dim lFile As String = IO.Path.Combine(pDirectory.FullName, lName)
                If IO.File.Exists(lFile) Then
                    For Each lLine As String In IO.File.ReadLines(lFile)
                        If lLine.ToLower.StartsWith("official dr value:") Then
                            Dim lDR As String = lLine.Substring(18).Trim
                            Return If(lDR.Contains("DR"), lDR, "DR" & lDR)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
    ' ---- end of TaggingApp's helpers ----

    ''' <summary>File.Move with the overwrite flag of newer .NET (Mono 6.8 has only the two-argument File.Move).</summary>
    Public Sub FileMove(ByVal pSourceFileName As String, ByVal pDestFileName As String, ByVal pOverwrite As Boolean)
        If pOverwrite AndAlso IO.File.Exists(pDestFileName) AndAlso IO.Path.GetFullPath(pSourceFileName) <> IO.Path.GetFullPath(pDestFileName) Then IO.File.Delete(pDestFileName)
        IO.File.Move(pSourceFileName, pDestFileName)
    End Sub

End Module
