' Reads Kodi-style .nfo sidecar files line by line and fills movie, TV series and episode property
' objects by stripping tag text, with no XML parser involved. Folder methods pair a media file
' whose extension appears in a space-separated list with the same-named .nfo; for movies, if no
' pair is found, they take the first .nfo the enumeration returns. Movie and series parsers write
' into the fields _MovieProperties and _TVSeriesProperties, so the public method must create the
' object before calling the private parser. An episode can also be built from an "SxxEyy" pattern
' in the media file name when it has no .nfo. The three small classes at the end only hold values
' for list display.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Hqub.MusicBrainz.API.Entities
Imports VelsaVo.MusicLibrary
Imports VelsaVo.SharedClasses
Imports Newtonsoft.Json

Public Class clsKodiMediaNFOFileProcessor
	''' <summary>
	''' Extensions are tested with String.Contains on this one string, so a match is any substring
	''' of it, not just a whole entry.
	''' </summary>
	Private ReadOnly mMovieediaTypesToDisplay As String = ".mkv .m2ts .vob .mp4 .avi"
	''' <summary>
	''' Path chosen by the last folder search; it is cleared at the start of each search so an
	''' earlier result cannot leak into a later one.
	''' </summary>
	Private _NFOFileName As String
	Private _MovieProperties As MovieProperties
	Private _TVSeriesProperties As TVSeriesProperties

	Public Function GetMoviePropertiesInFolder(pFolderInfo As DirectoryInfo) As MovieProperties
		dim NFOFileName="" 
		_NFOFileName = ""
		for each fi As FileInfo In pFolderInfo.EnumerateFiles("*.*")
			if fi.Extension <> "" AndAlso mMovieediaTypesToDisplay.Contains(fi.Extension) Then
				' Replace swaps every occurrence of the extension text in the full path, e.g.
				' D:\Film\Film.mkv becomes D:\Film\Film.nfo.
				NFOFileName = fi.FullName.Replace(fi.Extension, ".nfo")
				if File.Exists(NFOFileName) Then
					_NFOFileName = NFOFileName
					exit for
				End If
			End If
		next

		' No media file had a matching .nfo, so any .nfo in the folder is used instead.
		if _NFOFileName = "" Then
			for each nfoFile As FileInfo In pFolderInfo.EnumerateFiles("*.nfo")
				NFOFileName = nfoFile.FullName
				_NFOFileName = NFOFileName
				exit for
			Next
		End If

		if _NFOFileName <> "" Then
			' The parser fills _MovieProperties through a With block, so it has to exist before
			' the call.
			_MovieProperties = New MovieProperties()
			GetMoviePropertiesFromNFOFile(NFOFileName)
			Return _MovieProperties
		End If

		Return nothing
	End Function


	''' <summary>
	''' Returns Nothing when the file does not exist, because the parser then reports False.
	''' </summary>
	Public Function GetMoviePropertiesFromFile(pFileName As String) As MovieProperties
		_MovieProperties = New MovieProperties()
		if GetMoviePropertiesFromNFOFile(pFileName) Then
			Return _MovieProperties
		Else
			Return nothing
		End If
	End Function

	Public Function GetTVSeriesPropertiesFromFile(pFileName As String) As TVSeriesProperties
		_TVSeriesProperties = New TVSeriesProperties()
		if GetTVSeriesPropertiesFromNFOFile(pFileName) Then
			Return _TVSeriesProperties
		Else
			Return nothing
		End If
	End Function

	Public Function GetEpisodePropertiesFromFile(pFileName As String) As EpisodeProperties
		Return GetEpisodePropertiesFromNFOFile(pFileName)
	End Function	

	''' <summary>
	''' Prefers the sidecar .nfo; only when there is none does it parse the file name. For
	''' "Show.S01E05.Pilot.mkv", the regex gives "S01" and "E05", so Season is "01" and EpisodeNo is
	''' GetInt("05"), and splitting on "S01E05" leaves ".Pilot", which becomes the title "Pilot".
	''' </summary>
	Public Function GetEpisodePropertiesFromMediaFile (pMediaFile As FileInfo) As EpisodeProperties
		Dim EpisodeProp As EpisodeProperties = Nothing
		Dim FileName As String = pMediaFile.Name
		Dim FileWithoutExtension As String = FileName.Replace(pMediaFile.Extension, "")	
		Dim NFOFileName As String = pMediaFile.FullName.Replace(pMediaFile.Extension, ".nfo")	
		if File.Exists(NFOFileName) Then
            ' Set EpisodeProp to the return value of GetEpisodePropertiesFromNFOFile
            ' using the NFOFileName if it exists
            EpisodeProp = GetEpisodePropertiesFromNFOFile(NFOFileName)
		End If
		if EpisodeProp is nothing then
			Try
				EpisodeProp = new EpisodeProperties()
			
				' Both parts are "" when the name has no season/episode pattern, which leaves
				' Season and EpisodeNo unset.
				Dim SeasonAndEpisode As (Season As String, Episode As String) = GetTVSeriesSeasonAndEpisodeFromFileName(FileWithoutExtension)
				Dim SeasonEpisode As String = SeasonAndEpisode.Season & SeasonAndEpisode.Episode
				' Substring(1) drops the leading S or E letter.
				If SeasonAndEpisode.Season <> "" Then EpisodeProp.Season = SeasonAndEpisode.Season.Substring(1)
				If SeasonAndEpisode.Episode <> "" Then EpisodeProp.EpisodeNo = GetInt(SeasonAndEpisode.Episode.Substring(1))
				
				' The title is taken only when the season/episode text splits the name into
				' exactly two pieces; the text after it is the title.
				Dim Parts As String() = FileWithoutExtension.Split(SeasonEpisode, StringSplitOptions.None)
				If Parts.Length = 2 Then EpisodeProp.Title = RemoveLeadingCharacters(Parts(1))
            Catch ex As Exception
            End Try
		End If
		' FileName is set whether the values came from the .nfo or from the name.
		EpisodeProp.FileName = FileName
		Return EpisodeProp
	End Function
	''' <summary>
	''' Media files without a same-named .nfo are skipped, so the list can be shorter than the
	''' number of media files.
	''' </summary>
	Public Function GetEpisodePropertiesInFolder(pFolderInfo As DirectoryInfo) As List(Of EpisodeProperties)
		Dim mProperties As New List(Of EpisodeProperties)
		for each fi As FileInfo In pFolderInfo.EnumerateFiles("*.*")
			if mMovieediaTypesToDisplay.Contains(fi.Extension) Then
				dim NFOFileName As String = fi.FullName.Replace(fi.Extension, ".nfo")	
				if File.Exists(NFOFileName) Then
					mProperties.Add(GetEpisodePropertiesFromFile(NFOFileName))
				End If
			End If
		next
		return mProperties
	End Function

	''' <summary>
	''' Matches the first S/s plus one or two digits directly followed by E/e plus one or two
	''' digits; returns ("", "") when there is no such match.
	''' </summary>
	Private Shared Function GetTVSeriesSeasonAndEpisodeFromFileName(pFileName) As (String, String)
		' Use regular expressions to match and filter the relevant parts of the filename
		Dim SeasonEpisodeRegex As Regex = New Regex("(?<season>[Ss]\d{1,2})(?<episode>[Ee]\d{1,2})")
		Dim FileMatch As Match = SeasonEpisodeRegex.Match(pFileName)

		If Not FileMatch.Success Then
			Return ("", "")
		End If
		
		Return(FileMatch.Groups("season").Value, FileMatch.Groups("episode").Value)
	End Function

	''' <summary>
	''' Strips leading dashes, dots and spaces, e.g. " - Pilot" gives "Pilot"; a remainder that
	''' still contains a dot is treated as not a title and yields "".
	''' </summary>
	Public Function RemoveLeadingCharacters(pText As String) As String
		Dim Title As String = pText.Trim
	    If Title = "" Then
    	    Return ""
    	Else
        	Dim result As String = Title.TrimStart("- .".ToCharArray()).Trim
        	If result.Contains("."c) Then Return ""
        	Return result
    	End If
	End Function

	''' <summary>
	''' Expects each tag and its value on one line and checks them in a fixed order, so only the
	''' first matching branch applies to a line. A later line with the same tag overwrites scalar
	''' values; genres and directors are appended with a ", " prefix that is trimmed at the end.
	''' Returns True whenever the file exists.
	''' </summary>
	Private Function GetMoviePropertiesFromNFOFile(pFileName As String) As Boolean
		If File.Exists(pFileName) = False Then Return False

		Dim actorCount As Integer = 0
		Dim line As String
		Dim allCast As New Text.StringBuilder()

		Dim fileLines As List(Of String) = File.ReadAllLines(pFileName, System.Text.Encoding.UTF8).ToList
		with _MovieProperties

		For LinePtr As Integer = 0 To fileLines.Count - 1
			line = fileLines(LinePtr)
			If line.Contains("<title>") Then
				.Title = line.Trim.Replace("<title>", "").Replace("</title>", "")
			Else If line.Contains("<year>") Then
				.Year = line.Trim.Replace("<year>", "").Replace("</year>", "")
			Else If line.Contains("<runtime>") Then
				.Runtime = modUtils.GetInt(line.Trim.Replace("<runtime>", "").Replace("</runtime>", ""))
			Else If line.Contains("<plot>") Then
				.Plot = line.Trim.Replace("<plot>", "").Replace("</plot>", "")
			Else If line.Contains("<rating default=") And line.Contains("imdb") Then
				' The IMDb rating value is read from the line after the rating tag, and the
				' pointer is advanced so that line is not scanned again.
				LinePtr += 1
				line = fileLines(LinePtr)
				.IMDB = line.Trim.Replace("<value>", "").Replace("</value>", "")
			Else If line.Contains("<genre>") Then
				.Genre = $"{.Genre}, {line.Trim.Replace("<genre>", "").Replace("</genre>", "")}"
			Else If line.Contains("<actor>") And actorCount < 9 Then
				LinePtr += 1
				If actorCount = 0 Then
					allCast.Append(fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
				Else
					allCast.Append(", " & fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
				End If
				actorCount += 1
			Else If line.Contains("<director tmdbid=")
				Dim value As String = line.Replace("</director>", "")
				' For a director tag with an attribute, the name is the text after the first '>'
				' once the closing tag is removed.
				.Directed = $"{.Directed}, {value.Substring(value.IndexOf(">") + 1)}"
			Else If line.Contains("<director>")
				.Directed = line.Trim.Replace("<director>", "").Replace("</director>", "")
			End If

		Next
		.Cast = GetString(allCast.ToString)

		' Removes the ", " that the first appended genre brings in.
		If .Genre.StartsWith(", ") Then .Genre = .Genre.Substring(2)
		If .Directed.StartsWith(", ") Then .Directed = .Directed.Substring(2)
		End With

		Return true
	End Function

	''' <summary>
	''' Same line scan as the movie parser without runtime or director; any exception while reading
	''' or parsing returns False instead of propagating.
	''' </summary>
	Private Function GetTVSeriesPropertiesFromNFOFile(pFileName As String) As Boolean
	
		If File.Exists(pFileName) = False Then Return False
		Try
			Dim actorCount As Integer = 0
			Dim line As String
			Dim allCast As New Text.StringBuilder()

			Dim fileLines As List(Of String) = File.ReadAllLines(pFileName, System.Text.Encoding.UTF8).ToList

	    	with _TVSeriesProperties
				For LinePtr As Integer = 0 To fileLines.Count - 1
					line = fileLines(LinePtr)
					If line.Contains("<title>") Then
						.Title = line.Trim.Replace("<title>", "").Replace("</title>", "")
					Else If line.Contains("<year>") Then
						.Year = line.Trim.Replace("<year>", "").Replace("</year>", "")
					Else If line.Contains("<plot>") Then
						.Plot = line.Trim.Replace("<plot>", "").Replace("</plot>", "")
					Else If line.Contains("<rating default=") And line.Contains("imdb") Then
						LinePtr += 1
						line = fileLines(LinePtr)
						.IMDB = line.Trim.Replace("<value>", "").Replace("</value>", "")
					Else If line.Contains("<genre>") Then
						.Genre = $"{.Genre}, {line.Trim.Replace("<genre>", "").Replace("</genre>", "")}"
					Else If line.Contains("<actor>") And actorCount < 9 Then
						LinePtr += 1
						If actorCount = 0 Then
							allCast.Append(fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
						Else
							allCast.Append(", " & fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
						End If
						actorCount += 1
					End If
				Next
				.Cast = GetString(allCast.ToString)

				If .Genre.StartsWith(", ") Then .Genre = .Genre.Substring(2)
			End With

			Return true
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Builds a new object rather than using a field, and collects at most five actors. It does not
	''' check that the file exists. Runtime is converted with CInt here, unlike the GetInt calls
	''' elsewhere.
	''' </summary>
	Private Function GetEpisodePropertiesFromNFOFile(pFileName As String) As EpisodeProperties
		
		Dim Props As EpisodeProperties = new EpisodeProperties

		Dim actorCount As Integer = 0
		Dim line As String
		Dim allCast As New Text.StringBuilder()

		Dim fileLines As List(Of String) = File.ReadAllLines(pFileName, System.Text.Encoding.UTF8).ToList

		with Props
		For LinePtr As Integer = 0 To fileLines.Count - 1
			line = fileLines(LinePtr)
			If line.Contains("<title>") Then
				.Title = line.Trim.Replace("<title>", "").Replace("</title>", "")
			Else If line.Contains("<plot>") Then
				.Plot = line.Trim.Replace("<plot>", "").Replace("</plot>", "")
			Else If line.Contains("<rating default=") And line.Contains("imdb") Then
				LinePtr += 1
				line = fileLines(LinePtr)
				.IMDB = line.Trim.Replace("<value>", "").Replace("</value>", "")
			Else If line.Contains("<actor>") And actorCount < 5 Then
				LinePtr += 1
				If actorCount = 0 Then
					allCast.Append(fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
				Else
					allCast.Append(", " & fileLines(LinePtr).Trim.Replace("<name>", "").Replace("</name>", ""))
				End If
				actorCount += 1
			Else If line.Contains("<director>")
				.Directed = line.Trim.Replace("<director>", "").Replace("</director>", "")
			Else If line.Contains("<episode>")
				.EpisodeNo = modUtils.GetInt(line.Trim.Replace("<episode>", "").Replace("</episode>", ""))
			Else If line.Contains("<season>")
				.Season = line.Trim.Replace("<season>", "").Replace("</season>", "")
			Else If line.Contains("<runtime>")
				.Runtime = CInt(line.Trim.Replace("<runtime>", "").Replace("</runtime>", ""))
			Else If line.Contains("<aired>")
				.Aired = line.Trim.Replace("<aired>", "").Replace("</aired>", "")
			End If
		Next
		.Cast = GetString(allCast.ToString)
		If .Directed.StartsWith(", ") Then .Directed = .Directed.Substring(2)
		End with

		Return Props
	End Function
End Class

''' <summary>
''' Holds up to three name/value pairs plus an attribute for one list-box row.
''' </summary>
Public Class clsListBoxTMDBdata
	Public Property TagName As String
	Public Property TagValue As String
	Public Property TagName2 As String
	Public Property TagValue2 As String
	Public Property TagName3 As String
	Public Property TagValue3 As String
	Public Property TagAttribute As String
End Class

	''' <summary>
	''' One track row for a list box, with its length as an integer.
	''' </summary>
	Public Class clsListBoxTrack
		Public Property TrackName As String
		Public Property Artist As String
		Public Property Length As Integer
	End Class

	''' <summary>
	''' One release row for a list box, keeping the release, release-group and artist IDs alongside
	''' the displayed name and date.
	''' </summary>
	Public Class clsListBoxRelease
		Public Property ReleaseName As String
		Public Property ReleaseDate As String
		Public Property Type As String
		Public Property ReleaseID As String
		Public Property ReleaseGroupID As String
		Public Property ArtistID As String
	End Class
