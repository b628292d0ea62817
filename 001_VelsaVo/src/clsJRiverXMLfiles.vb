' Reads and writes per-media-file sidecar XML files that hold audio tags in an MPL layout, with
' one <Field Name="..."> element per line. Both public tag methods get the sidecar path from
' GetXMLFileNameFromMediaFileName, and they act only when the media file itself exists. Updating
' patches matching field lines of an existing sidecar in place, or writes a complete new one.
' Reading picks the values back out line by line. Years are stored as OLE Automation day serials
' by the two private converters, and failures are reported through ErrorEvent instead of being
' thrown.
Imports System.IO

Public Class clsJRiverXMLfiles

	Public Event ErrorEvent(pErrorMsg As String)
	Public Event FolderProcessed(sender As Object, e As EventArgs)
	Public Event NFOCreated(pNFOfilename As String)
	Public Event NFOWarningMessage(pWarningMessage As String)

	Public Property Artist As String
		Get
			Return mArtist
		End Get
		Set(value As String) 'trimming fixes borked characters after the string due to the string length of 120 charatcers reached & other funnyness in music metadata!
			mArtist = value.Trim
		End Set
	End Property
	Public Property ConcertName As String
		Get
			Return mConcertName
		End Get
		Set(value As String) 'trimming fixes borked characters after the string due to the string length of 120 charatcers reached & other funnyness in music metadata!
			mConcertName = value.Trim
		End Set
	End Property
	Public Property Year As String
		Get
			Return mYear
		End Get
		Set(value As String)
			mYear = value
		End Set
	End Property

	Public Property Genre As String
		Get
			Return mGenre
		End Get
		Set(value As String)
			mGenre = value
		End Set
	End Property
	Public WriteOnly Property InBatchMode As Boolean
		Set(value As Boolean)
			mInBatchMode = value
		End Set
	End Property
	Public ReadOnly Property LastFolderProcessed As String
		Get
			Return mLastFolderProcessed
		End Get
	End Property

	Private mLastFolderProcessed As String = ""
	Private mFileMediaTypesToProcess As String = ".m2ts .mkv .mka .vob .mp4 .m4a .avi .ts"
	Private mCancelProcessing As Boolean = False
	Private mShowDialogIfDataMissing As Boolean = False
	Private mArtist As String
	Private mConcertName As String
	Private mYear As String
	Private mGenre As String
	Private mInBatchMode As Boolean = False

#Region "XML Files Processing"
	''' <summary>
	''' Writes the given tags to the media file's sidecar. Returns True on success, and False when
	''' the media file is missing or an exception was raised as ErrorEvent. The ByRef parameters are
	''' only read here.
	''' </summary>
	Public Function UpdateXMLAudioTags(pMediaFileFullName As String,
									   ByRef pTrack As String,
									   ByRef pAlbumArtist As String,
									   ByRef pAlbumName As String,
									   ByRef pArtistName As String,
									   ByRef pSongTitle As String,
									   ByRef pYear As String,
									   ByRef pGenre As String,
									   ByRef pComment As String) As Boolean
		' The path is computed outside the Try because GetXMLFileNameFromMediaFileName catches its
		' own errors and returns "" instead.
		Dim lXMLfilename As String = GetXMLFileNameFromMediaFileName(pMediaFileFullName)
		Try
			If File.Exists(pMediaFileFullName) Then
				' An existing sidecar is patched line by line, so any other fields it holds
				' survive. A field that has no matching line is not added.
				If File.Exists(lXMLfilename) Then
					Dim lpXMLlines As String() = File.ReadAllLines(lXMLfilename)
					UpdateValueInXML(lpXMLlines, "Album Artist", pAlbumArtist)
					UpdateValueInXML(lpXMLlines, "Album", pAlbumName)
					' Only a four-character year is stored. For example, "1975" becomes the serial
					' for 1 Jan 1975, while "" or "75" leaves the existing Date line untouched.
					If pYear.Length = 4 Then UpdateValueInXML(lpXMLlines, "Date", ConvertYEARtoJRiverDate(pYear))
					UpdateValueInXML(lpXMLlines, "Track #", pTrack)
					UpdateValueInXML(lpXMLlines, "Artist", pArtistName)
					UpdateValueInXML(lpXMLlines, "Name", pSongTitle)
					UpdateValueInXML(lpXMLlines, "Genre", pGenre)
					UpdateValueInXML(lpXMLlines, "Comment", pComment)
					' The whole file is rewritten from the patched array, so the original line
					' order is kept.
					File.Delete(lXMLfilename)
					File.WriteAllLines(lXMLfilename, lpXMLlines)
				Else
					'Create a basic MCL XML file
					Dim lpXMLlines As New List(Of String)
					' With no sidecar yet, a complete one is built from scratch. Each field goes
					' on its own line so that GetValueFromXML and UpdateValueInXML can find it
					' later. The Date line is left out unless the year has four characters.
					lpXMLlines.Add("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes"" ?>")
					lpXMLlines.Add("<MPL Version=""2.0"" Title=""JRSidecar"" PathSeparator=""/"">")
					lpXMLlines.Add("<Item>")
					lpXMLlines.Add("<Field Name=""Album Artist"">" & GetEscapedXMLstring(pAlbumArtist) & "</Field>")
					lpXMLlines.Add("<Field Name=""Album"">" & GetEscapedXMLstring(pAlbumName) & "</Field>")
					If pYear.Length = 4 Then lpXMLlines.Add("<Field Name=""Date"">" & ConvertYEARtoJRiverDate(pYear) & "</Field>")
					' The track number is written as given, without passing through
					' GetEscapedXMLstring.
					lpXMLlines.Add("<Field Name=""Track #"">" & pTrack & "</Field>")
					lpXMLlines.Add("<Field Name=""Artist"">" & GetEscapedXMLstring(pArtistName) & "</Field>")
					lpXMLlines.Add("<Field Name=""Name"">" & GetEscapedXMLstring(pSongTitle) & "</Field>")
					lpXMLlines.Add("<Field Name=""Genre"">" & GetEscapedXMLstring(pGenre) & "</Field>")
					lpXMLlines.Add("<Field Name=""Comment"">" & GetEscapedXMLstring(pComment) & "</Field>")
					lpXMLlines.Add("</Item>")
					lpXMLlines.Add("</MPL>")
					File.WriteAllLines(lXMLfilename, lpXMLlines.ToArray)
				End If
			Else
				Return False
			End If
			Return True
		Catch ex As Exception
			RaiseEvent ErrorEvent("Error in UpdateXMLAudioTags: " & ex.Message)
			Return False
		End Try
	End Function
	''' <summary>
	''' Returns "" instead of throwing when the path cannot be parsed, so File.Exists in the callers
	''' treats the sidecar as missing.
	''' </summary>
	Public Function GetXMLFileNameFromMediaFileName(pMediaFileFullName As String) As String
		Try
			Dim lpFileDetails As IO.FileInfo = New IO.FileInfo(pMediaFileFullName)
			Dim lFolder As String = lpFileDetails.Directory.FullName
			Dim lExtension As String = lpFileDetails.Extension.ToLower
			' The lower-cased extension becomes part of the sidecar name, so "song.mkv" maps to
			' "song_mkv_JRSidecar.xml" in the same folder, and so does "song.MKV".
			Dim lXMLfilename As String = lpFileDetails.Name.Replace(lpFileDetails.Extension, lExtension.Replace(".", "_")) & "_JRSidecar.xml"
			Return IO.Path.Combine(lFolder, lXMLfilename)
		Catch ex As Exception
			Return ""
		End Try
	End Function
   Public Function DoesXMLFileExistFoMediaFile(pMediaFileFullName As String) As Boolean
		Try
			Return File.Exists(GetXMLFileNameFromMediaFileName(pMediaFileFullName))
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Fills the ByRef tags from the sidecar. Returns True whenever the media file exists, even if
	''' no sidecar does; in that case the arguments keep the values the caller passed in.
	''' </summary>
	Public Function GetXMLAudioTags(pMediaFileFullName As String,
									ByRef pTrack As String,
									ByRef pAlbumArtist As String,
									ByRef pAlbumName As String,
									ByRef pArtistName As String,
									ByRef pSongTitle As String,
									ByRef pYear As String,
									ByRef pGenre As String,
									ByRef pComment As String) As Boolean
		Dim lXMLfilename As String = GetXMLFileNameFromMediaFileName(pMediaFileFullName)
		Try
			If File.Exists(pMediaFileFullName) Then
				If File.Exists(lXMLfilename) Then
					Dim lpXMLlines As String() = File.ReadAllLines(lXMLfilename)
					pAlbumArtist = GetValueFromXML(lpXMLlines, "Album Artist")
					pAlbumName = GetValueFromXML(lpXMLlines, "Album")
					' Date holds a day serial, which the next line reduces to a four-digit year,
					' or to "" when it is absent or zero.
					pYear = GetValueFromXML(lpXMLlines, "Date")
					pYear = ConvertJRiverYearToYEAR(pYear)
					pTrack = GetValueFromXML(lpXMLlines, "Track #")
					pArtistName = GetValueFromXML(lpXMLlines, "Artist")
					pSongTitle = GetValueFromXML(lpXMLlines, "Name")
					pGenre = GetValueFromXML(lpXMLlines, "Genre")
					pComment = GetValueFromXML(lpXMLlines, "Comment")
				End If
			Else
				Return False
			End If
			Return True
		Catch ex As Exception
			RaiseEvent ErrorEvent("Error in GetXMLAudioTags: " & ex.Message)
			Return False
		End Try
	End Function
	''' <summary>
	''' Finds the first line containing the exact opening tag and strips that tag and &lt;/Field&gt;
	''' from it, so only single-line fields are read whole. The closing quote in the search tag
	''' stops "Album" from matching "Album Artist". A missing key yields an empty string after
	''' cleaning.
	''' </summary>
	Private Function GetValueFromXML(plines As String(), pKey As String) As String
		Dim lValue As String = ""
		Dim lSearch As String = "<Field Name=""" & pKey & """>"
		Try
			For Each lLine In plines
				If lLine.Contains(lSearch) Then
					lValue = lLine.Trim.Replace(lSearch, "").Replace("</Field>", "").Trim
					Exit For
				End If
			Next
		Catch ex As Exception
			RaiseEvent ErrorEvent("Error in GetValueFromXML: " & ex.Message)
			lValue = ""
		End Try
		Return GetCleanXMLstring(lValue)
	End Function
	''' <summary>
	''' Replaces the first line that holds the key's opening tag with a newly built, escaped field
	''' line. The array is written through the counted index because assigning to the For Each
	''' variable alone would not change the array.
	''' </summary>
	Private Function UpdateValueInXML(ByRef plines As String(), pKey As String, pValue As String) As String
		Dim lErrMessage As String = ""
		Dim lSearch As String = "<Field Name=""" & pKey & """>"
		Try
			Dim lLineCounter As Integer = 0
			For Each lLine In plines
				If lLine.Contains(lSearch) Then
					lLine = "<Field Name=""" & pKey & """>" & GetEscapedXMLstring(pValue) & "</Field>"
					plines(lLineCounter) = lLine
					Exit For
				End If
				lLineCounter = lLineCounter + 1
			Next
			Return "ok"
		Catch ex As Exception
			RaiseEvent ErrorEvent("Error in UpdateValueInXML: " & ex.Message)
			lErrMessage = ""
			Return lErrMessage
		End Try
	End Function
	''' <summary>
	''' Turns a day serial back into a year via Date.FromOADate; for example, "27395" gives 1975.
	''' Empty, zero or unparsable input yields "".
	''' </summary>
	Private Function ConvertJRiverYearToYEAR(pInput As String) As String
		If pInput = "" Then Return ""
		Try
			If GetDouble(pInput) = 0 Then Return ""
			Return Date.FromOADate(CDbl(pInput)).Year.ToString
		Catch ex As Exception
			Return ""
		End Try
	End Function
	Private Function ConvertYEARtoJRiverDate(pInput As String) As String
		Try
			' Counts the days from 31 Jan 1899 to 31 Jan of the given year and subtracts 363,
			' which gives the OLE Automation serial of 1 January of that year. For "1900" this is
			' 365 − 363 = 2, i.e. 1 Jan 1900. "1975" gives 27395, which ConvertJRiverYearToYEAR
			' maps back to 1975.
			Return (DateDiff(DateInterval.Day, CDate("1899-1-31"), CDate(pInput & "-1-31")) - 363).ToString
		Catch ex As Exception
			RaiseEvent ErrorEvent("Error in ConvertYEARtoJRiverDate: " & ex.Message)
			Return ""
		End Try
	End Function
#End Region

End Class
