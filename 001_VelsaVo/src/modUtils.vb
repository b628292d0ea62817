Imports System.Data.Common
Imports System.Text
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml

''' <summary>
''' Nothing as a Single is 0, so null, DBNull and any failed conversion all return 0.
''' </summary>
Partial Public Module modUtils
    Public gFilenameTrackSeparator As String = "."

    ''' <summary>
    ''' Gets a nullable string from Object.
    ''' </summary>
    ''' 
    ''' <param name="val">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable string.
    ''' </returns>
    Public Function GetString(ByVal val As Object) As String
        ' Never returns Nothing: a null or DBNull value becomes an empty string, so the result can
        ' be compared or trimmed without a null check.
        If val Is DBNull.Value OrElse val Is Nothing Then
            Return String.Empty
        Else
            Return val.ToString()
        End If
    End Function

    ''' <summary>
    ''' Gets a nullable Integer from Object.
    ''' </summary>
    ''' 
    ''' <param name="val">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable Integer.
    ''' </returns>
    Public Function GetInt(ByVal val As Object) As Integer

        Try
            ' Empty text returns 0 before Convert is tried. Text that is not a number or is out of
            ' range, e.g. "abc" or "3000000000", throws inside Convert and also returns 0, so 0
            ' can mean no value.
            If val Is DBNull.Value OrElse val Is Nothing OrElse (val & "") = "" Then Return 0
            Return Convert.ToInt32(val)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Gets a nullable Long Integer from Object.
    ''' </summary>
    ''' 
    ''' <param name="val">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable Long Integer.
    ''' </returns>
    Public Function GetLong(ByVal val As Object) As Long

        Try
            ' Same rules as GetInt, but with the Int64 range.
            If val Is DBNull.Value OrElse val Is Nothing OrElse (val & "") = "" Then Return 0
            Return Convert.ToInt64(val)
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Gets a nullable Date from Object.
    ''' </summary>
    ''' 
    ''' <param name="value">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable Date.
    ''' </returns>
    Public Function GetDate(ByVal value As Object) As DateTime
        Try
            If value Is Nothing Then Return DateTime.MinValue
            ' Nothing as a DateTime is its default, which equals DateTime.MinValue, so null and
            ' DBNull give the same result. Date text is not parsed and also gives MinValue.
            If value Is DBNull.Value Then Return Nothing
            If TypeOf value Is Date Then Return value
            Return DateTime.MinValue

        Catch ex As Exception
            Return DateTime.MinValue
        End Try
    End Function
    Public Function GetSingle(ByVal value As Object) As Single
        Try
            If value Is Nothing Then Return Nothing
            If value Is DBNull.Value Then Return Nothing
            Return Convert.ChangeType(value, GetType(Single))

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function GetDecimal(ByVal value As Object) As Decimal
        Try
            ' As in GetSingle, Nothing is 0 here, so every null or failed conversion returns 0.
            If value Is Nothing Then Return Nothing
            If value Is DBNull.Value Then Return Nothing
            Return Convert.ChangeType(value, GetType(Decimal))

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function GetDouble(ByVal value As Object) As Double
        Try
            ' As in GetSingle, Nothing is 0 here, so every null or failed conversion returns 0.
            If value Is Nothing Then Return Nothing
            If value Is DBNull.Value Then Return Nothing
            Return Convert.ChangeType(value, GetType(Double))

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Gets a nullable Guid from Object.
    ''' </summary>
    ''' 
    ''' <param name="value">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable Guid.
    ''' </returns>
    Public Function GetGuid(ByVal value As Object) As Guid
        ' Nothing as a Guid is Guid.Empty. There is no Try here, so text that is not a GUID makes
        ' the Guid constructor throw to the caller.
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        Return New Guid(value.ToString())
    End Function

    ''' <summary>
    ''' Gets a nullable Boolean from Object.
    ''' </summary>
    ''' 
    ''' <param name="value">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable Boolean.
    ''' </returns>
    Public Function GetBool(ByVal value As Object) As Boolean
        ' Nothing as a Boolean is False. Only Boolean and Integer values are read, and for an
        ' Integer only 1 is True. Any other type, including Long or the text "True", gives False.
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        If TypeOf value Is Boolean Then Return value
        If TypeOf value Is Integer Then Return CInt(Fix(value)) = 1
        Return Nothing
    End Function


    ''' <summary>
    ''' Gets a nullable byte array from  Object.
    ''' </summary>
    ''' 
    ''' <param name="value">
    ''' The value to convert.
    ''' </param>
    ''' 
    ''' <returns>
    ''' A nullable byte array.
    ''' </returns>
    Public Function GetByteArray(ByVal value As Object) As Byte()
        If value Is Nothing OrElse value Is DBNull.Value Then Return Nothing
        ' Any value that is not already a Byte array makes this cast throw.
        Return CType(value, Byte())
    End Function
    Public Function FixedLengthStringL(ByVal pIn As String, ByVal pLength As Integer) As String
        ' Pads with spaces, then cuts to exactly pLength characters, e.g. ("ab", 4) gives "ab  "
        ' and ("abcdef", 4) gives "abcd".
        Return pIn.PadRight(pLength).Substring(0, pLength)
    End Function
    Public Function GetCleanXMLstring(ByVal pInput As String) As String
        'This looks worse than it is, when saving to XML any & " ' < > are automatically escaped
        'but often they have escaped during numerous saved, so the following removes any additional
        'escaping that has already been done before re-escaping
        Return pInput.Replace("&amp;", "&").Replace("&quot;", Chr(34)).Replace("&apos;", Chr(39)).Replace("&lt;", "<").Replace("&gt;", ">")
    End Function
    Public Function GetEscapedXMLstring(ByVal pInput As String) As String
        Return Security.SecurityElement.Escape(pInput)
    End Function
    Public Function GetLeadingDigits(ByVal pText As String) As String
        ' Stops at the first non-digit, e.g. "07 Intro" gives "07" and "Intro" gives "".
        Return New String(pText.TakeWhile(Function(c) Char.IsDigit(c)).ToArray)
    End Function
    Public Function GetYearFromString(ByVal pInputString As String) As String
        ' Takes the first run of four digits anywhere, even inside a longer number, e.g. "12345"
        ' gives "1234".
        Dim MatchResults As MatchCollection = Regex.Matches(pInputString, "[0-9]{4}")
        If MatchResults.Count > 0 Then
            Return MatchResults.Item(0).ToString
        Else
            Return ""
        End If
    End Function
    Public Sub GetArtistTitleAndYearFromFileFolderName(ByVal pFolderOrFileName As String, ByRef pArtistName As String, ByRef pTitle As String, ByRef pYear As String, Optional ByRef pType As String = "")
        Dim strSplit() As String
        ' The hyphen, en dash, minus sign and em dash are tried in that order, and the first one
        ' present wins. Splitting into at most two parts keeps later separators in the title, e.g.
        ' "A - B - C" gives artist "A" and title "B - C". With no separator, artist and title keep
        ' the caller's values.
        If pFolderOrFileName.Contains(" - ") Then
            strSplit = Split(pFolderOrFileName, " - ", 2)
            If strSplit.Length = 2 Then
                pArtistName = strSplit(0).Trim
                pTitle = strSplit(1).Trim
            End If
        ElseIf pFolderOrFileName.Contains(" – ") Then 'e.g. Mike Stern – Trip The Night Away (2019)
            strSplit = Split(pFolderOrFileName, " – ", 2)
            If strSplit.Length = 2 Then
                pArtistName = strSplit(0).Trim
                pTitle = strSplit(1).Trim
            End If
        ElseIf pFolderOrFileName.Contains(" − ") Then
            strSplit = Split(pFolderOrFileName, " − ", 2)
            If strSplit.Length = 2 Then
                pArtistName = strSplit(0).Trim
                pTitle = strSplit(1).Trim
            End If
        ElseIf pFolderOrFileName.Contains(" — ") Then
            strSplit = Split(pFolderOrFileName, " — ", 2)
            If strSplit.Length = 2 Then
                pArtistName = strSplit(0).Trim
                pTitle = strSplit(1).Trim
            End If
        End If

        Try
            ' pTitle is read as the ByVal input and then overwritten with the bracketed year
            ' removed, e.g. "Trip The Night Away (2019)" gives title "Trip The Night Away" and
            ' year "2019".
            GetYearWithinBrackets(pTitle, pTitle, pYear)
        Catch
        End Try

    End Sub
    Friend Sub GetYearWithinBrackets(ByVal pAlbumString As String, ByRef pAlbumName As String, ByRef pYear As String)
        Try
            Dim strAlbum As String = GetString(pAlbumString)
            Dim MatchResults As MatchCollection = Regex.Matches(strAlbum, "\([0-9]{4}\)") 'will look for 4 consecutive digits between round brackets (i.e. parenthesis) e.g. (2019)
            If MatchResults.Count > 0 Then
                Try
                    ' Substring(1, 4) skips the opening bracket, e.g. "(2019)" gives "2019".
                    pYear = GetString(MatchResults.Item(0)).Substring(1, 4)
                Catch
                    pYear = ""
                End Try

                ' Replace removes every occurrence of the matched text, not only the first, before
                ' trimming.
                pAlbumName = strAlbum.Replace(MatchResults.Item(0).ToString, "").Trim
            Else
                MatchResults = Regex.Matches(strAlbum, "\[[0-9]{4}\]") 'will look for 4 consecutive digits between square brackets e.g. [2019]
                ' With no [yyyy] either, pYear and pAlbumName keep the caller's values.
                If MatchResults.Count = 0 Then Exit Sub
                Try
                    pYear = GetString(MatchResults.Item(0)).Substring(1, 4)
                Catch
                    pYear = ""
                End Try
                pAlbumName = strAlbum.Replace(MatchResults.Item(0).ToString, "").Trim
            End If
        Catch
            'Do Nothing - using default values for AlbumTitle and Year, supplied by the calling procedure
        End Try

    End Sub
    Public Function SplitStringByCommaButIgnoreCommaInBrackets(ByVal pInput As String, Optional ByVal pParenthesesOnly As Boolean = True) As String()
        Dim pattern As String = ",\s*(?![^\[\]()]*[\]])(?![^\(\)]*\))"  'separate on comma not contained within respectively brackets or parentheses.
        ' The default pattern needs a comma followed by exactly one space, so "a,b" is not split.
        ' The lookahead skips a comma when a ")" comes before any "(", that is, when the comma is
        ' inside parentheses.
        If pParenthesesOnly Then pattern = ", (?![^(]*\))"
        ' The example splits into "rock", "rock 'n' roll", "blues (electric, delta)" and "fusion".
        Return Regex.Split(pInput, pattern)  'Split on comma not contained within parentheses e.g: "rock, rock 'n' roll, blues (electric, delta), fusion"
    End Function
    Public Function GetValueFromNFOInFolder(ByVal pDirectory As DirectoryInfo, ByVal pKey As String, ByVal pCurrentValue As String) As String
        'Look up the value in the NFO files of the folder; when none is found there, the current value (e.g. from the DB) is returned
        Dim strReturn As String = ""
        Try
            ' concert.nfo is read as plain lines, not XML. The first line containing the literal
            ' "<key>" wins, and both tags are stripped from the trimmed line, so a tag with
            ' attributes or one spread over several lines is not found.
            If System.IO.File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then 'look for a file called 'concert.nfo' or if it does not exist, simply take the first NFO file alphabetically
                Dim strLines As String() = File.ReadAllLines(Path.Combine(pDirectory.FullName, "concert.nfo"), Text.Encoding.UTF8)
                For Each vLine As String In strLines
                    If vLine.Contains("<" & pKey & ">") Then
                        strReturn = GetCleanXMLstring(vLine.Trim.Replace("<" & pKey & ">", "").Replace("</" & pKey & ">", ""))
                        Exit For
                    End If
                Next
            Else
                strReturn = ""
            End If
        Catch
            strReturn = ""
        End Try
        If strReturn = "" Then
            ' Other .nfo files are read as XML in name order. Only a direct child of a
            ' "musicvideo" root counts, files that fail to load are skipped, and the first
            ' non-empty value wins.
            For Each fiNFO As FileInfo In pDirectory.GetFiles("*.nfo").OrderBy(Function(x) x.Name)
                If fiNFO.Name <> "concert.nfo" Then
                    Dim xmlNFO As New XmlDocument
                    Try
                        xmlNFO.Load(fiNFO.FullName)
                        Dim xmlRoot As XmlNode = xmlNFO.SelectSingleNode("/musicvideo")
                        If xmlRoot IsNot Nothing AndAlso xmlRoot.Item(pKey) IsNot Nothing Then
                            strReturn = GetString(xmlRoot.Item(pKey).InnerText).Trim
                        End If
                    Catch
                        strReturn = ""
                    End Try
                    xmlNFO = Nothing
                    If strReturn <> "" Then Exit For
                End If
            Next
        End If
        ' The caller's current value is used only when no NFO gave a value, so a value found in an
        ' NFO always replaces it.
        If strReturn = "" And pCurrentValue <> "" Then
            GetValueFromNFOInFolder = pCurrentValue
        Else
            GetValueFromNFOInFolder = strReturn
        End If
    End Function
    Public Function GetValueFromNFOFile(ByVal pNFOFullFileNmae As String, ByVal pKey As String, ByVal pCurrentValue As String) As String
        'For the specified file and tag, return the InnerText (e.g. the year) else an empty string if not found
        Dim strReturn As String = ""
        Try
            ' Uses the same line-based read as for concert.nfo. A missing or unreadable file gives
            ' "".
            If System.IO.File.Exists(pNFOFullFileNmae) Then
                Dim strLines As String() = File.ReadAllLines(pNFOFullFileNmae, Text.Encoding.UTF8)
                For Each vLine As String In strLines
                    If vLine.Contains("<" & pKey & ">") Then
                        strReturn = GetCleanXMLstring(vLine.Trim.Replace("<" & pKey & ">", "").Replace("</" & pKey & ">", ""))
                        GetValueFromNFOFile = strReturn
                        Exit Function
                    End If
                Next
            Else
                strReturn = ""
            End If
        Catch
            strReturn = ""
        End Try
        GetValueFromNFOFile = strReturn
    End Function
    Public Function RemoveLeadingNumbers(ByVal pString As String) As String
        'strip off any leading 'track number'
        If pString.Length = 0 Then Return ""
        Dim tRegex As New Regex("[0-9]")
        Dim intCnt As Integer
        Dim strCnt As String
        Dim flgSW As Boolean = False
        ' Dots and hyphens are passed over, while a space or any other non-digit ends the scan.
        ' E.g. "01.Intro" stops at "I" and gives "Intro". "1999" runs to the end, where intCnt
        ' equals Len, and is returned unchanged.
        For intCnt = 0 To Len(pString) - 1
            strCnt = pString.Substring(intCnt, 1)
            If Not strCnt = "." And Not strCnt = "-" Then
                If strCnt = " " Then
                    flgSW = True
                End If
                If Not tRegex.IsMatch(strCnt) OrElse flgSW Then 'not a nummeric character and not en embedded one like 'Live in the 1990's i.e. must be end of leading number(s)
                    Exit For
                End If
            End If
        Next
        If Not intCnt = Len(pString) Then
            RemoveLeadingNumbers = pString.Substring(intCnt).Trim
        Else
            RemoveLeadingNumbers = pString
        End If
    End Function

    Public Function StripLanguagePrefix(ByVal pTitle As String) As String
        If pTitle.Length = 0 Then Return ""
        Try
            ' A colon as the third character marks a two-character prefix, e.g. "en:Title" gives
            ' "Title". Titles shorter than three characters throw in Substring and come back
            ' unchanged.
            If pTitle.Substring(2, 1) = ":" Then Return pTitle.Substring(3)
        Catch
        End Try
        Return pTitle
    End Function

    Friend Function GetMediaAudioCodec(ByVal pMusicFile As String, ByVal pStreamNo As Integer, ByRef pCodecID As String) As String

        Dim strTrackCodec As String = ""
        ' pCodecID is cleared first so it stays empty when MediaInfo fails.
        pCodecID = ""
        Try
            Using MI As New MediaInfo(pMusicFile)
                pCodecID = GetString(MI.Get_(StreamKind.Audio, pStreamNo, "CodecID", InfoKind.Text, InfoKind.Name)) 'e.g. m4a 'AAC LC' most preferable re MP4 when alac and aac available in the same MP4 container
                strTrackCodec = MI.Get_(StreamKind.Audio, pStreamNo, "Format/String", InfoKind.Text, InfoKind.Name) 'e.g. m4a 'AAC LC' most preferable re MP4 when alac and aac available in the same MP4 container
                Dim strCommercial As String = MI.Get_(StreamKind.Audio, pStreamNo, "Format_Commercial", InfoKind.Text, InfoKind.Name) 'e.g. m4a 'DELOS DISC' most significant, if not available, Format may contains something more useful like FLAC,, else it's the leastt significant e.g. m4a 'MPEG Audio' MP4 container equivalent of 'MP3'
                Dim strFormat As String = MI.Get_(StreamKind.Audio, pStreamNo, "Format", InfoKind.Text, InfoKind.Name) 'e.g. m4a 'MPEG-4' (which is correct for a m4a MP4 container) usually some sort of MPEG
                ' The result reads "<Format> <Format/String> (<Format_Commercial>)". Any exception
                ' returns "" instead.
                Return strFormat & " " & strTrackCodec & " (" & strCommercial & ")"
            End Using

        Catch
        End Try
        Return ""
    End Function
    Public Function GetMediaFileDurationInMMSS(ByVal pMusicFile As String) As String
        Dim lngDuration As Long = 0

        Try
            Using MI As New MediaInfo(pMusicFile)
                lngDuration = GetLong(MI.Get_(StreamKind.General, 0, "Duration", InfoKind.Text, InfoKind.Name))  'in milliseconds e.g. 233416
                ' GetLong gives 0 both for a missing and an unreadable general duration, so either
                ' case falls back to the first audio stream.
                If lngDuration = 0 Then
                    lngDuration = GetLong(MI.Get_(StreamKind.Audio, 0, "Duration", InfoKind.Text, InfoKind.Name))  'in milliseconds e.g. 233416 (especially when m4a file has more than 1 stream, that is a Rich Media MP4
                End If
            End Using
            Dim span As TimeSpan = TimeSpan.FromMilliseconds(lngDuration)
            Dim intHoursToMinutes = span.Hours
            ' Hours are folded into minutes, e.g. 3725000 ms gives "62:05.000". Below one hour,
            ' 233416 ms gives "03:53.416".
            If intHoursToMinutes > 0 Then
                'e.g. a double CD set that was mastered to one file, but more sensibly presented as a single with 2 CDs
                Return ((intHoursToMinutes * 60) + span.Minutes).ToString.PadLeft(2, "0") & ":" & span.Seconds.ToString.PadLeft(2, "0") & "." & span.Milliseconds.ToString.PadLeft(3, "0")
            Else
                Return (span.Minutes).ToString.PadLeft(2, "0") & ":" & span.Seconds.ToString.PadLeft(2, "0") & "." & span.Milliseconds.ToString.PadLeft(3, "0")
            End If
        Catch
        End Try
        ' On failure the result is "00:00" without milliseconds, whereas a zero duration gives
        ' "00:00.000".
        Return "00:00"
    End Function
    Public Function GetMediaAudioBitDepthOfStream(ByVal pMusicFile As String, ByVal pStreamNo As Integer) As String
        Try
            Using MI As New MediaInfo(pMusicFile)
                ' Returns MediaInfo's text as is, e.g. "16" or "24". Any exception gives "".
                Return MI.Get_(StreamKind.Audio, pStreamNo, "BitDepth", InfoKind.Text, InfoKind.Name)
            End Using
        Catch
        End Try
        Return ""
    End Function

End Module
