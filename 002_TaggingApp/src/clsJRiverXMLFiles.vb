' Walks a tree of concert video folders and works out artist, concert name, year and genre for
' each folder. It takes them from the folder name, from concert.nfo, from other .nfo files and,
' when needed, from a dialog, then writes them to concert.nfo and to a sidecar XML beside each
' media file. StartProcessing feeds each visible subfolder to ProcessDirectoryTree, which recurses
' and hands every folder to ProcessMusicDirectory. That method resolves the values into the class
' fields and then calls ProcessFolderMediaFiles to number and tag the files. The cancel flag and
' the four tag fields are shared across all folders of one run, and events report processed and
' skipped folders.
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Xml
Imports DevExpress.XtraEditors

Public Class clsJRiverXMLfiles
    Private WithEvents _BGWorker As New clsBGWorker
    Private mLastFolderProcessed As String = ""
    ''' <summary>
    ''' Space-separated list of lower-case extensions; callers test membership with String.Contains
    ''' on this text, so an extension counts as supported whenever its text occurs anywhere in the
    ''' list, e.g. ".mkv" passes and ".mp3" does not.
    ''' </summary>
    Private mFileMediaTypesToProcess As String = ".m2ts .mkv .mka .vob .mp4 .m4a .avi .ts"
    ''' <summary>
    ''' Copied from the dialog's ProcessingCancelled when a dialog is cancelled, and checked before
    ''' each top-level folder and at the start of every folder, so once set the rest of the walk
    ''' does nothing.
    ''' </summary>
    Private mCancelProcessing As Boolean = False
    ''' <summary>
    ''' When True the dialog appears only for folders with a blank value; when False
    ''' ProcessMusicDirectory shows it for every folder.
    ''' </summary>
    Private mShowDialogIfDataMissing As Boolean = False
    ''' <summary>
    ''' FolderProcessed carries no data; handlers read LastFolderProcessed, which is set just before
    ''' it is raised.
    ''' </summary>
    Public Event FolderProcessed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NFOCreated(ByVal pNFOfilename As String)
    Public Event NFOWarningMessage(ByVal pWarningMessage As String)

    ''' <summary>
    ''' Values for the folder being handled; ProcessMusicDirectory overwrites them on every path
    ''' that reaches tagging, and the fallback concert.nfo write and ProcessFolderMediaFiles read
    ''' them afterwards.
    ''' </summary>
    Private mArtist As String
    Private mConcertName As String
    Private mYear As String
    Private mGenre As String

    ''' <summary>
    ''' Passed on to each dialog; StartProcessing turns it on for the whole walk, and only the
    ''' InBatchMode property changes it otherwise.
    ''' </summary>
    Private mInBatchMode As Boolean = False
    ''' <summary>
    ''' Artist and ConcertName trim the value on set; Year and Genre below store it exactly as
    ''' given.
    ''' </summary>
    Public Property Artist As String
        Get
            Return mArtist
        End Get
        Set(ByVal value As String)
            mArtist = value.Trim
        End Set
    End Property

    Public Property ConcertName As String
        Get
            Return mConcertName
        End Get
        Set(ByVal value As String)
            mConcertName = value.Trim
        End Set
    End Property

    Public Property Year As String
        Get
            Return mYear
        End Get
        Set(ByVal value As String)
            mYear = value
        End Set
    End Property

    Public Property Genre As String
        Get
            Return mGenre
        End Get
        Set(ByVal value As String)
            mGenre = value
        End Set
    End Property

    Public WriteOnly Property InBatchMode As Boolean
        Set(ByVal value As Boolean)
            mInBatchMode = value
        End Set
    End Property


    ''' <summary>
    ''' Folder name only, not its full path, of the last folder in which at least one media file was
    ''' tagged.
    ''' </summary>
    Public ReadOnly Property LastFolderProcessed As String
        Get
            Return mLastFolderProcessed
        End Get
    End Property

    ''' <summary>
    ''' Builds the sidecar path from the media file's folder and its name with the extension
    ''' altered, plus "_JRSidecar.xml". Any exception, such as from a malformed path, yields ""
    ''' instead of a path.
    ''' </summary>
    Public Function GetXMLFileNameFromMediaFileName(pMediaFileFullName As String) As String

        Dim mediaFileInfo As IO.FileInfo
        Dim pMediaFileName As String
        Dim pMediaFolder As String
        Dim pExtension As String
        Try
            mediaFileInfo = New IO.FileInfo(pMediaFileFullName)
            pMediaFolder = mediaFileInfo.Directory.FullName
            pExtension = mediaFileInfo.Extension.ToLower
            ' The extension's dot becomes an underscore so sidecars for files that share a base
            ' name stay separate. For example, "Live.mkv" and "Live.MKV" become "Live_mkv_JRSidecar.xml".
            pMediaFileName = mediaFileInfo.Name.Replace(mediaFileInfo.Extension, pExtension.Replace(".", "_"))
            Return Path.Combine(pMediaFolder, pMediaFileName & "_JRSidecar.xml")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Because the name builder returns "" on failure, a bad path ends in File.Exists("") and so
    ''' gives False rather than an exception.
    ''' </summary>
    Public Function DoesXMLFileExistFoMediaFile(pMediaFileFullName As String) As Boolean
        Dim lXMLfile As String
        Try
            lXMLfile = GetXMLFileNameFromMediaFileName(pMediaFileFullName)
            Return IO.File.Exists(lXMLfile)

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the ByRef tag values from the media file's sidecar. Returns False only when the media
    ''' file itself is missing or an error is shown; when no sidecar exists it still returns True
    ''' and leaves every ByRef argument as the caller passed it.
    ''' </summary>
    Public Function GetXMLAudioTags(pMediaFileFullName As String, ByRef pTrack As String, ByRef pAlbumArtist As String, _
                                    ByRef pAlbumName As String, ByRef pArtistName As String, ByRef pSongTitle As String, _
                                    ByRef pYear As String, ByRef pGenre As String, ByRef pComment As String) As Boolean
        Dim pMediaXMLFile As String
        Dim lLines As String()
        pMediaXMLFile = GetXMLFileNameFromMediaFileName(pMediaFileFullName)
        Try
            'Check source and destination exists
            If Not IO.File.Exists(pMediaFileFullName) Then
                Return False
            Else
                If IO.File.Exists(pMediaXMLFile) Then
                    lLines = IO.File.ReadAllLines(pMediaXMLFile)

                    pAlbumArtist = GetValueFromXML(lLines, "Album Artist")
                    pAlbumName = GetValueFromXML(lLines, "Album")
                    ' The Date field holds a day number, turned into a four-digit year string; a
                    ' missing or zero date ends up as "".
                    pYear = GetValueFromXML(lLines, "Date")
                    pYear = ConvertJRiverYearToYEAR(pYear)
                    pTrack = GetValueFromXML(lLines, "Track #")
                    pArtistName = GetValueFromXML(lLines, "Artist")
                    pSongTitle = GetValueFromXML(lLines, "Name")
                    pGenre = GetValueFromXML(lLines, "Genre")
                    pComment = GetValueFromXML(lLines, "Comment")
                End If
            End If
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetXMLAudioTags: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the first line that holds the key's opening tag and strips that tag and the closing
    ''' tag, so the value must sit on the same line as both tags. The search text includes the
    ''' closing quote and bracket, so key "Album" does not match the "Album Artist" line. A key with
    ''' no matching line gives "", which still goes through GetCleanXMLstring.
    ''' </summary>
    Private Function GetValueFromXML(ByVal plines() As String, pKey As String) As String
        Dim pResult As String = ""
        Dim pLookForString As String = "<Field Name=" & Chr(34) & pKey & Chr(34) & ">"
        Try
            For Each lline As String In plines
                If lline.Contains(pLookForString) Then
                    pResult = lline.Trim.Replace(pLookForString, "").Replace("</Field>", "").Trim
                    Exit For
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in GetValueFromXML: " & ex.Message)
            pResult = ""
        End Try
        Return GetCleanXMLstring(pResult)
    End Function

    ''' <summary>
    ''' Writes the tags into the media file's sidecar; the ByRef arguments are only read. An
    ''' existing sidecar keeps its layout and only lines already holding a matching Field are
    ''' replaced, so a field absent from the file is not added. A new sidecar gets the XML header,
    ''' an MPL root, one Item and one Field line per tag. Returns False when the media file is
    ''' missing or an error is shown.
    ''' </summary>
    Public Function UpdateXMLAudioTags(pMediaFileFullName As String, ByRef pTrack As String, ByRef pAlbumArtist As String, _
                                ByRef pAlbumName As String, ByRef pArtistName As String, ByRef pSongTitle As String, _
                                ByRef pYear As String, ByRef pGenre As String, ByRef pComment As String) As Boolean


        Dim pMediaXMLFile As String
        Dim lLines As String()
        pMediaXMLFile = GetXMLFileNameFromMediaFileName(pMediaFileFullName)
        Try
            'Check source and destination exists
            If Not IO.File.Exists(pMediaFileFullName) Then
                Return False
            Else
                If IO.File.Exists(pMediaXMLFile) Then
                    lLines = IO.File.ReadAllLines(pMediaXMLFile)
                    UpdateValueInXML(lLines, "Album Artist", pAlbumArtist)
                    UpdateValueInXML(lLines, "Album", pAlbumName)
                    ' The Date field is touched only for a four-character year, so a blank or
                    ' partial year leaves any stored date as it was, and a new sidecar then gets
                    ' no Date line.
                    If pYear.Length = 4 Then
                        UpdateValueInXML(lLines, "Date", ConvertYEARtoJRiverDate(pYear))
                    End If
                    UpdateValueInXML(lLines, "Track #", pTrack)
                    UpdateValueInXML(lLines, "Artist", pArtistName)
                    UpdateValueInXML(lLines, "Name", pSongTitle)
                    UpdateValueInXML(lLines, "Genre", pGenre)
                    UpdateValueInXML(lLines, "Comment", pComment)
                    Application.DoEvents()
                    'Save to file
                    IO.File.Delete(pMediaXMLFile)
                    Application.DoEvents()
                    IO.File.WriteAllLines(pMediaXMLFile, lLines)
                Else
                    'XML file does not exist - generate
                    Dim lLineList As New List(Of String)

                    lLineList.Add("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" &
                                  Chr(34) & " standalone=" & Chr(34) & "yes" & Chr(34) & " ?>")
                    lLineList.Add("<MPL Version=" & Chr(34) & "2.0" & Chr(34) & " Title=" & Chr(34) & "JRSidecar" &
                              Chr(34) & " PathSeparator=" & Chr(34) & "/" & Chr(34) & ">")
                    lLineList.Add("<Item>")

                    lLineList.Add("<Field Name=" & Chr(34) & "Album Artist" & Chr(34) & ">" &
                                    GetEscapedXMLstring(pAlbumArtist) & "</Field>")
                    lLineList.Add("<Field Name=" & Chr(34) & "Album" & Chr(34) & ">" &
                                    GetEscapedXMLstring(pAlbumName) & "</Field>")
                    If pYear.Length = 4 Then
                        lLineList.Add("<Field Name=" & Chr(34) & "Date" & Chr(34) & ">" &
                                        ConvertYEARtoJRiverDate(pYear) & "</Field>")
                    End If
                    lLineList.Add("<Field Name=" & Chr(34) & "Track #" & Chr(34) & ">" & pTrack & "</Field>")
                    lLineList.Add("<Field Name=" & Chr(34) & "Artist" & Chr(34) & ">" &
                                    GetEscapedXMLstring(pArtistName) & "</Field>")
                    lLineList.Add("<Field Name=" & Chr(34) & "Name" & Chr(34) & ">" &
                                    GetEscapedXMLstring(pSongTitle) & "</Field>")
                    lLineList.Add("<Field Name=" & Chr(34) & "Genre" & Chr(34) & ">" & GetEscapedXMLstring(pGenre) & "</Field>")
                    lLineList.Add("<Field Name=" & Chr(34) & "Comment" & Chr(34) & ">" &
                                    GetEscapedXMLstring(pComment) & "</Field>")

                    lLineList.Add("</Item>")
                    lLineList.Add("</MPL>")
                    IO.File.WriteAllLines(pMediaXMLFile, lLineList.ToArray)
                    Application.DoEvents()
                End If
            End If
            Return True
        Catch ex As Exception
            XtraMessageBox.Show("Error in UpdateXMLAudioTags: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the first line holding the key's opening tag with a freshly built Field line
    ''' carrying the escaped value. The array is changed in place, which is how the caller receives
    ''' the edit; idx runs alongside the For Each so the matching slot can be assigned. Returns
    ''' "ok", or "" after showing an error, and callers ignore the result.
    ''' </summary>
    Private Function UpdateValueInXML(ByRef plines() As String, pKey As String, pValue As String) As String
        Dim pResult As String = ""
        Dim pLookForString As String = "<Field Name=" & Chr(34) & pKey & Chr(34) & ">"
        Try
            Dim idx As Integer = 0
            For Each lline As String In plines
                If lline.Contains(pLookForString) Then
                    lline = "<Field Name=" & Chr(34) & pKey & Chr(34) & ">" & GetEscapedXMLstring(pValue) & "</Field>"
                    plines(idx) = lline
                    Exit For
                End If
                idx = idx + 1
            Next
            Application.DoEvents()
            Return "ok"
        Catch ex As Exception
            XtraMessageBox.Show("Error in UpdateValueInXML: " & ex.Message)
            pResult = ""
        End Try
        Return pResult
    End Function

    ''' <summary>
    ''' Reads the Date field as an OLE Automation day number and returns its calendar year. Empty
    ''' input, a value GetDouble gives as 0, or anything FromOADate rejects returns "". Example:
    ''' "36526" is 1 January 2000, giving "2000".
    ''' </summary>
    Private Function ConvertJRiverYearToYEAR(pInput As String) As String
        If pInput = "" Then
            Return ""
        End If

        Try
            If GetDouble(pInput) = 0 Then
                Return ""
            End If

            Dim oDate As Date
            ' The string is converted implicitly to the Double that FromOADate expects.
            oDate = Date.FromOADate(pInput)
            Return oDate.Year.ToString

        Catch

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Counts the days from 31 January 1899 to 31 January of the given year, subtracts 363 and
    ''' returns the count as text. Trace for "2000": 36889 days, minus 363 gives 36526, which
    ''' ConvertJRiverYearToYEAR reads back as 2000, so a year survives a write and a read. A year
    ''' CDate cannot parse shows an error and returns "".
    ''' </summary>
    Private Function ConvertYEARtoJRiverDate(pInput As String) As String
        Dim pDateAdded As String
        Try
            pDateAdded = DateDiff(DateInterval.Day, CDate("1899-1-31"), CDate(pInput & "-1-31"),
                                  FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 363
            Return pDateAdded
        Catch ex As Exception
            XtraMessageBox.Show("Error in ConvertYEARtoJRiverDate: " & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Runs the batch over each immediate subfolder of the start folder in name order; the start
    ''' folder's own files are not tagged. Hidden, system and "$RECYCLE.BIN" folders are skipped. A
    ''' missing start folder shows an error and nothing runs.
    ''' </summary>
    Public Sub StartProcessing(pStartFolder As String, pShowDialogIfDataMissing As Boolean)
        If Not Directory.Exists(pStartFolder) Then
            XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Both flags are reset here, so a cancel from an earlier run does not carry over.
        mShowDialogIfDataMissing = pShowDialogIfDataMissing
        mCancelProcessing = False

        mInBatchMode = True
        Dim lDirectoryInfo = New DirectoryInfo(pStartFolder)
        For Each lDirectory In lDirectoryInfo.GetDirectories().OrderBy(Function(x) x.Name)
            If (((lDirectory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0) And
                                    (Not lDirectory.Name = "$RECYCLE.BIN")) Then
                If mCancelProcessing Then
                    Exit Sub
                End If
                ProcessDirectoryTree(lDirectory)

            End If
        Next

    End Sub

    ''' <summary>
    ''' Depth-first and pre-order: the folder is handled before its subfolders, which are visited in
    ''' name order with the same hidden, system and recycle-bin filter as StartProcessing. Only
    ''' UnauthorizedAccessException is caught around the folder itself; any other exception from it
    ''' goes to the caller.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As DirectoryInfo)
        ' Here you can do whatever you want with the directory and its files
        ' A folder that cannot be read, such as one with access denied, is reported and
        ' skipped, and the walk goes on with the next folder.
        Try
            ProcessMusicDirectory(pDirectory)
        Catch ex As UnauthorizedAccessException
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name & " Not processed - " & ex.Message)
        End Try

        ' Recursion step

        Try

            ' An exception while listing or recursing is swallowed, and it also ends this loop, so
            ' the remaining sibling folders at this level are not visited.
            For Each sub_directory In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If (((sub_directory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0) And
                                    (Not sub_directory.Name = "$RECYCLE.BIN")) Then

                    ' Cancellation is not checked here; the check at the start of
                    ' ProcessMusicDirectory makes each later folder return at once.
                    ProcessDirectoryTree(sub_directory)
                End If
                Application.DoEvents()

            Next
        Catch ex As Exception
            'Ignore Errors
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the four values for one folder, then tags its media files. Sources in order are the
    ''' folder name (only when no concert.nfo exists), concert.nfo, then other .nfo files, and a
    ''' value found in an NFO wins over the folder-name value. The dialog then confirms or completes
    ''' them, and they are saved to concert.nfo before tagging. Folders without supported media are
    ''' reported and skipped before any NFO is read.
    ''' </summary>
    Public Sub ProcessMusicDirectory(pDirectory As DirectoryInfo)
        Dim pArtistName As String = ""
        Dim pAlbumName As String = ""
        Dim pYear As String = ""
        Dim pGenre As String = ""

        If mCancelProcessing Then
            Exit Sub
        End If

        If Not DoesFolderContainMediaFiles(pDirectory) Then
            RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name &
                                         " Does Not contain any supported video files")
            Exit Sub
        End If

        'Try to extract Artist name - Album name from sub directory
        If Not File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
            'NO NFO file exists
            'See if we can get data from folder name
            If pDirectory.Name.Contains(" - ") Or pDirectory.Name.Contains(" " & ChrW(&H200E) & "– ") Then
                ' Reached when the folder name contains " - " or a space, a left-to-right mark and
                ' an en dash; GetArtistTitleAndYearFromFileFolderName then fills artist, album and
                ' year through its ByRef arguments.
                Dim pFolderName As String
                pFolderName = pDirectory.Name
                Dim pYearFromFolderName As String = ""
                GetArtistTitleAndYearFromFileFolderName(
                                            pFolderName, pArtistName, pAlbumName, pYear, pYearFromFolderName)
            End If
        End If
        Application.DoEvents()
        'Harvest audio file information from NFO file
        pArtistName = GetValueFromNFO(pDirectory, "artist", pArtistName)
        pAlbumName = GetValueFromNFO(pDirectory, "album", pAlbumName)
        pYear = GetValueFromNFO(pDirectory, "year", pYear)
        pGenre = GetValueFromNFO(pDirectory, "genre", pGenre)

        'If Advanced options check to ensure data is complete
        If mShowDialogIfDataMissing Then
            ' The dialog is shown only when a value is blank. Otherwise the values go straight to
            ' the fields, and concert.nfo is written only by the existence check further down if
            ' none exists yet.
            If CheckIfDataIsMising(pArtistName, pAlbumName, pYear, pGenre) Then
                'One or more of the required variables are not present
                Dim newFrm As New frmMusicVideoInfo
                newFrm.InBatchMode = mInBatchMode
                newFrm.CurrentFolder = "Folder Name: " & pDirectory.Name
                newFrm.Artist = pArtistName
                newFrm.ConcertName = pAlbumName
                newFrm.Year = pYear
                newFrm.Genre = pGenre
                newFrm.ShowDialog()

                ' On Cancel the folder is left untouched, with no NFO written and no files tagged.
                ' Whether the whole walk stops depends on the form's ProcessingCancelled.
                If newFrm.DialogResult = DialogResult.Cancel Then
                    mCancelProcessing = newFrm.ProcessingCancelled
                    Exit Sub
                Else
                    'Update NFO with revisded data
                    mArtist = newFrm.Artist
                    mConcertName = newFrm.ConcertName
                    mYear = newFrm.Year
                    mGenre = newFrm.Genre
                    ' Title is built as "artist: concert", e.g. "Artist: Show". Writing or
                    ' updating concert.nfo here means a later run finds these values through
                    ' GetValueFromNFO.
                    CreateConcertNfoFile(pDirectory.FullName, "", mArtist & ": " & mConcertName, mArtist,
                                         mConcertName, Nothing, mYear, mGenre)
                End If
            Else
                'all data is present so use it for this folder
                mArtist = pArtistName
                mConcertName = pAlbumName
                mYear = pYear
                mGenre = pGenre
            End If

        Else
            'no advanced options check - therefore always show the dialogue box
            Dim newFrm As New frmMusicVideoInfo
            ' Same dialog flow as above, but it runs for every folder whether or not its values
            ' are complete.
            newFrm.InBatchMode = mInBatchMode
            newFrm.CurrentFolder = "Folder Name: " & pDirectory.Name
            newFrm.Artist = pArtistName
            newFrm.ConcertName = pAlbumName
            newFrm.Year = pYear
            newFrm.Genre = pGenre
            newFrm.ShowDialog()

            If newFrm.DialogResult = DialogResult.Cancel Then
                mCancelProcessing = newFrm.ProcessingCancelled
                Exit Sub
            Else
                'Update NFO with revisded data
                mArtist = newFrm.Artist
                mConcertName = newFrm.ConcertName
                mYear = newFrm.Year
                mGenre = newFrm.Genre
                CreateConcertNfoFile(pDirectory.FullName, "", mArtist & ": " & mConcertName, mArtist,
                                     mConcertName, Nothing, mYear, mGenre)
            End If
        End If
        Application.DoEvents()

        'See if a Concert.nfo file has been created
        If Not File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
            ' Covers the no-dialog path: a folder still without concert.nfo gets one built from
            ' the values just stored. After an accepted dialog the file already exists, so nothing
            ' happens.
            CreateConcertNfoFile(pDirectory.FullName, "", mArtist & ": " & mConcertName, mArtist,
                                                mConcertName, Nothing, mYear, mGenre)
        End If

        If Not mCancelProcessing Then
            ' Tagging needs both artist and concert name non-empty, while year and genre may be
            ' empty; an artist with no concert name only raises a warning.
            If Not mArtist = "" And Not mConcertName = "" Then
                ProcessFolderMediaFiles(pDirectory, "*.*", mArtist, mConcertName, mGenre, mYear, "")
            Else
                RaiseEvent NFOWarningMessage("Folder: " & pDirectory.Name &
                                             " Not processed - no Artist and Concert name provided")
            End If
        End If

    End Sub

    ''' <summary>
    ''' True when any of the four values is empty or only whitespace.
    ''' </summary>
    Private Function CheckIfDataIsMising(ArtistName As String, AlbumName As String, Year As String,
                                         Genre As String) As Boolean
        If ArtistName.Trim = "" Or AlbumName.Trim = "" Or Year.Trim = "" Or Genre.Trim = "" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up one key for a folder. concert.nfo is scanned as text for a line with "&lt;key&gt;"
    ''' and the text between the tags is taken. If that gives nothing, every other .nfo file is
    ''' parsed as XML in name order and the key is read as a child of the musicvideo root; the first
    ''' non-empty value stops the search. A file that fails to load or lacks the element counts as
    ''' empty. pCurrentValue is returned only when every source was empty.
    ''' </summary>
    Private Function GetValueFromNFO(pDirectory As DirectoryInfo, pKey As String, pCurrentValue As String) As String
        Dim pResult As String
        pResult = ""
        Try
            'See if Concert.nfo file exists
            If File.Exists(Path.Combine(pDirectory.FullName, "concert.nfo")) Then
                'Process Concert.nfo file
                Dim lines As String() = File.ReadAllLines(Path.Combine(pDirectory.FullName, "concert.nfo"))
                For Each line In lines
                    ' Matching on the bare opening tag means a value split over several lines, or
                    ' a tag carrying attributes, is not found.
                    If (line.Contains("<" & pKey & ">")) Then
                        pResult = GetCleanXMLstring(line.Trim.Replace("<" & pKey & ">", "").Replace("</" & pKey & ">", ""))
                        Exit For
                    End If
                Next
            Else
                pResult = ""
            End If
        Catch ex As Exception
            pResult = ""
        End Try
        If pResult = "" Then
            For Each lFile As FileInfo In pDirectory.GetFiles("*.nfo").OrderBy(Function(x) x.Name)
                If Not lFile.Name = "concert.nfo" Then
                    Dim pNFODOC As New XmlDocument()
                    ' Clearing XmlResolver stops Load from fetching external DTDs or entities
                    ' named in the file.
                    pNFODOC.XmlResolver = Nothing
                    Try
                        pNFODOC.Load(lFile.FullName)
                        pResult = pNFODOC.SelectSingleNode("/musicvideo")(pKey).InnerText
                    Catch ex As Exception
                        pResult = ""
                    End Try
                End If
                If Not pResult = "" Then
                    Exit For
                End If
            Next
        End If

        If pResult = "" And Not pCurrentValue = "" Then
            Return pCurrentValue
        Else
            Return pResult
        End If

    End Function

    ''' <summary>
    ''' Returns True at the first file with a supported extension; subfolders are not looked at.
    ''' </summary>
    Private Function DoesFolderContainMediaFiles(pDirectory As DirectoryInfo) As Boolean
        For Each lmediaFile As FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If lmediaFile.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(lmediaFile.Extension.Trim.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Numbers the supported media files 1, 2, 3… in OrderByNatural name order and writes each
    ''' one's sidecar. The song title is the file name without its extension, and the artist fills
    ''' both the Album Artist and Artist fields. Unsupported files take no track number.
    ''' FolderProcessed fires only when at least one file was tagged: with three videos pTrack ends
    ''' at 4, and with none it stays at 1.
    ''' </summary>
    Private Sub ProcessFolderMediaFiles(pDirectory As DirectoryInfo, pPattern As String, pArtistName As String,
                                        pAlbumName As String, pGenre As String, pYear As String, pComment As String)
        Dim pTrack As Integer = 1
        Dim pSongName As String
        pSongName = ""
        For Each lmediaFile As FileInfo In pDirectory.GetFiles("*.*").OrderByNatural(Function(x) x.Name)
            If lmediaFile.Extension <> "" AndAlso mFileMediaTypesToProcess.Contains(lmediaFile.Extension.Trim.ToLower) Then
                Application.DoEvents()
                ' Replace removes every occurrence of the extension text, e.g. "Live.mkv" becomes
                ' "Live".
                pSongName = Replace(lmediaFile.Name, lmediaFile.Extension, "")
                ' A failed write shows its message inside UpdateXMLAudioTags, and the track number
                ' still advances for the next file.
                UpdateXMLAudioTags(lmediaFile.FullName, pTrack.ToString, pArtistName, pAlbumName, pArtistName,
                           pSongName, pYear, pGenre, pComment)
                pTrack = pTrack + 1
            End If
        Next

        If pTrack > 1 Then
            mLastFolderProcessed = pDirectory.Name
            RaiseEvent FolderProcessed(Me, Nothing)
        End If


    End Sub


    ''' <summary>
    ''' Writes concert.nfo in the given folder. When the file exists, the values go through
    ''' UpdateConcertNfoFile and the method returns. Otherwise a new file is written with title,
    ''' artist, album, an optional tmdbid, year and genre under a musicvideo root.
    ''' </summary>
    Public Sub CreateConcertNfoFile(pDirectory As String, pVideoFileName As String, pTitle As String,
                                    pArtist As String, pAlbum As String, ptmdbid As String, pYear As String,
                                    pGenre As String)
        Dim pFullName As String


        pFullName = Path.Combine(pDirectory, "concert.nfo")
        Try
            'Update existing NFO file
            If File.Exists(pFullName) Then
                Call UpdateConcertNfoFile(pFullName, pTitle, pArtist, pAlbum, ptmdbid, pYear, pGenre)
                Exit Sub
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error deleting NFO file: " & pFullName & " - " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' These artist renames apply only when a new file is created, not when an existing one is
        ' updated.
        If pArtist = "ACDC" Then
            pArtist = "AC/DC"
        End If
        If pArtist = "ELO" Then
            pArtist = "Electric Light Orchestra"
        End If

        'Now create the new nfo file
        Try
            ' AppendText creates the file, and this path is reached only when it was absent, so
            ' the text written forms the whole file.
            Using sw As StreamWriter = File.AppendText(pFullName)
                If File.Exists(pFullName) Then
                    sw.Write("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) &
                             " standalone=" & Chr(34) & "yes" & Chr(34) & "?>")
                    sw.Write(Environment.NewLine)
                    sw.Write("<musicvideo>")
                    sw.Write(Environment.NewLine)
                    sw.Write("   <title>" & GetEscapedXMLstring(pTitle) & "</title>")
                    sw.Write(Environment.NewLine)
                    sw.Write("   <artist>" & GetEscapedXMLstring(pArtist) & "</artist>")
                    sw.Write(Environment.NewLine)
                    sw.Write("   <album>" & GetEscapedXMLstring(pAlbum) & "</album>")
                    sw.Write(Environment.NewLine)

                    ' The tmdbid element is written only when GetString gives a non-empty value;
                    ' the calls from ProcessMusicDirectory pass Nothing, so for them it is left
                    ' out.
                    If Not GetString(ptmdbid) = "" Then
                        sw.Write("   <tmdbid>" & ptmdbid & "</tmdbid>")
                        sw.Write(Environment.NewLine)
                    End If
                    sw.Write("   <year>" & GetEscapedXMLstring(pYear) & "</year>")
                    sw.Write(Environment.NewLine)
                    sw.Write("   <genre>" & GetEscapedXMLstring(pGenre) & "</genre>")
                    sw.Write(Environment.NewLine)
                    sw.Write("</musicvideo>")
                    sw.Write(Environment.NewLine)
                End If
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & pFullName & " file - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns early when the file is gone, then updates each node in turn. Every UpdateNFONode
    ''' call loads and saves the whole file, so one update takes five or six load-and-save cycles.
    ''' tmdbid is touched only when non-empty, so an existing tmdbid is kept.
    ''' </summary>
    Private Sub UpdateConcertNfoFile(pNFOName As String, pTitle As String, pArtist As String, pAlbum As String,
                                     ptmdbid As String, pYear As String, pGenre As String)
        Try
            If Not (File.Exists(pNFOName)) Then
                Exit Sub
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error finding NFO file: " & pNFOName & " - " & ex.Message, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'Replace existing values
        UpdateNFONode(pNFOName, "title", pTitle)
        UpdateNFONode(pNFOName, "artist", pArtist)
        UpdateNFONode(pNFOName, "album", pAlbum)
        If Not GetString(ptmdbid) = "" Then
            UpdateNFONode(pNFOName, "tmdbid", ptmdbid)
        End If
        UpdateNFONode(pNFOName, "year", pYear)
        UpdateNFONode(pNFOName, "genre", pGenre)
    End Sub

    ''' <summary>
    ''' Sets one child element of the musicvideo root. If that child is absent, the indexer returns
    ''' Nothing and setting InnerText throws; the exception is caught and the second block appends a
    ''' new element instead. A missing or unreadable file makes both blocks fail without any
    ''' message.
    ''' </summary>
    Private Sub UpdateNFONode(pNFOfile As String, pKey As String, pValue As String)
        Try
            If File.Exists(pNFOfile) Then
                'Update an existing node
                Dim pNFODOC As New XmlDocument()
                pNFODOC.XmlResolver = Nothing
                pNFODOC.Load(pNFOfile)
                pNFODOC.SelectSingleNode("/musicvideo")(pKey).InnerText = GetString(pValue)
                pNFODOC.Save(pNFOfile)
                Exit Sub
            End If

        Catch ex As Exception
            'Ignore errors
        End Try

        'Create new node
        Try
            Dim pNFODOC As New XmlDocument()
            pNFODOC.XmlResolver = Nothing
            pNFODOC.Load(pNFOfile)
            Dim Root As XmlNode = pNFODOC.SelectSingleNode("/musicvideo")
            ' The new element goes after the root's existing children and gets the value as
            ' passed, without GetString.
            Dim pNode As XmlNode = pNFODOC.CreateNode("element", pKey, "")
            pNode.InnerText = pValue
            Root.AppendChild(pNode)
            pNFODOC.Save(pNFOfile)

        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub

End Class
