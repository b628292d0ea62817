' Reorganises music folders beneath a chosen root in one of two modes. Mode 1 moves each visible
' top-level folder named like 'Artist - Title' to Root\Artist\Title. Mode 2 walks each visible
' folder tree depth-first and renames every folder to the album tag of its media files.
' StartProcessing must run first, because it sets the root that mode 1 moves into. All work runs
' on the calling thread, and DoEvents keeps the UI responsive.
Imports System.IO
Imports DevExpress.Utils.DirectXPaint.Svg
Imports VelsaVo

Public Class clsRenameMusicFolders

    Private mRootFolderName As String
    ''' <summary>
    ''' Comma-separated search patterns. They are split and trimmed for GetFiles, and the raw string
    ''' is also searched as a substring, so an extension such as '.mp3' passes because it occurs
    ''' inside '*.mp3'.
    ''' </summary>
    Private mSupportedTaggingFileMediaTypes As String = "*.flac, *.dsf,*.mp3, *.aac, *.ape, *.wavpack, *.mp4, *.m4a, *.wma"

    Public Sub StartProcessing(pStartFolder As String, pRenameType As Integer)
        'http://stackoverflow.com/questions/718078/how-do-i-recursively-list-all-the-files-in-a-directory-in-c-sharp
        'http://stackoverflow.com/questions/1234585/find-all-files-and-their-ids3-tags-from-a-directory-and-its-sub-directories
        'http://stackoverflow.com/questions/8024779/how-to-determine-which-files-are-tagged-mp3-files-in-c-sharp

        If Not System.IO.Directory.Exists(pStartFolder) Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Start Folder does Not exist", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            mRootFolderName = pStartFolder

            Dim dirInfo As New DirectoryInfo(pStartFolder)
            ' Only immediate children are visited here. Hidden or system folders and the recycle
            ' bin are skipped, and any rename type other than 1 or 2 does nothing.
            For Each folder As System.IO.DirectoryInfo In dirInfo.GetDirectories()
                'Ignore hidden folders
                If ((folder.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0) And (folder.Name <> "$RECYCLE.BIN") Then
                    Select Case pRenameType
                        Case 1
                            'Music Files
                            ProcessMusicDirectory(folder)
                        Case 2
                            'Extra Fanart
                            ProcessDirectoryTree(folder)
                    End Select
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Handles the folder itself before its children. An exception while listing or recursing
    ''' silently abandons the remaining subfolders at this level.
    ''' </summary>
    Private Sub ProcessDirectoryTree(pDirectory As System.IO.DirectoryInfo)
        ProcessFolderMusicFiles(pDirectory)

        Try
            For Each folder As System.IO.DirectoryInfo In pDirectory.GetDirectories()
                'Ignore hidden folders
                If ((folder.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0) And (folder.Name <> "$RECYCLE.BIN") Then
                    ProcessDirectoryTree(folder)
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Accepts a space-surrounded hyphen, en dash, minus sign or em dash. If the helper returns
    ''' artist A and title T, a folder under root R moves to R\A\T, and R\A is created first if it
    ''' is missing. An existing R\A\T makes MoveTo throw to the caller. Names without a separator
    ''' only show a message.
    ''' </summary>
    Private Sub ProcessMusicDirectory(pDirectory As System.IO.DirectoryInfo)
        Dim sArtist As String = ""
        Dim sTitle As String = ""
        Dim sArtistFolder As String = ""
        Dim sTitleFolder As String = ""

        If pDirectory.Name.Contains(" - ") Or pDirectory.Name.Contains(" – ") Or pDirectory.Name.Contains(" − ") Or pDirectory.Name.Contains(" — ") Then
            'ok check
            Call modUtils.GetArtistAndTitleFromFileFolderName(pDirectory.Name, sArtist, sTitle)
            If sArtist <> "" And sTitle <> "" Then
                sArtistFolder = System.IO.Path.Combine(mRootFolderName, sArtist)
                If Not System.IO.Directory.Exists(sArtistFolder) Then System.IO.Directory.CreateDirectory(sArtistFolder)

                sTitleFolder = Path.Combine(sArtistFolder, sTitle)
                pDirectory.MoveTo(sTitleFolder)
            End If
        Else
            DevExpress.XtraEditors.XtraMessageBox.Show("Folder name: " & pDirectory.Name & " does not contain a hypen/dash/minus character to split by 'Artist - Title' and will be ignored")
        End If
    End Sub


    Private Sub ProcessFolderMusicFiles(pDirectory As System.IO.DirectoryInfo)
        'First determine the Album name
        'Bands memebers may have different artist names for each track so using folder name is a better artistfolder name
        Dim sAlbumName As String = ""
        'Ensure extrafanart is exlcuded from scan 
        If pDirectory.Name <> "extrafanart" Then
            ' Patterns are tried in list order, and the search ends at the first pattern whose
            ' files yield a non-empty album. In a mixed folder, FLAC tags therefore win over MP3
            ' tags.
            Dim numMediaFiles As Integer = 0
            For Each sPatternSearch As String In mSupportedTaggingFileMediaTypes.Split(","c).Select(Function(s) s.Trim)
                Dim fCount As Integer = pDirectory.GetFiles(sPatternSearch).Count

                If fCount > 0 Then
                    numMediaFiles = numMediaFiles + fCount
                    sAlbumName = ProcessFolderMediaFiles(pDirectory, sPatternSearch)
                    If sAlbumName <> "" Then Exit For
                End If
            Next

            Try
                If sAlbumName <> "" Then
                    Dim sRevisedAlbumName As String = RemoveIllegalFolderNameCharacters(sAlbumName)
                    ' The names are compared case-insensitively, so a name that differs only in
                    ' case is left alone. Example: album 'Live: 1999?' renames the folder to the
                    ' sibling 'Live 1999'. Rename errors are shown rather than thrown.
                    If pDirectory.Name.ToUpper <> sRevisedAlbumName.ToUpper Then
                        pDirectory.MoveTo(System.IO.Path.Combine(pDirectory.Parent.FullName, sRevisedAlbumName))

                    End If
                End If
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show("Error Renaming Album Folder to: " & sAlbumName & " " & ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Strips the nine characters listed below and nothing else, so an input made only of them
    ''' returns an empty string.
    ''' </summary>
    Private Function RemoveIllegalFolderNameCharacters(pInput As String) As String
        'Remove all ileagel characters which may be in a title.  This is generie and not specific to that OS
        '< (less than)
        '> (greater than)
        ': (colon)
        '" (double quote)
        '/ (forward slash)
        '\ (backslash)
        '| (vertical bar or pipe)
        '? (question mark)
        '* (asterisk)

        RemoveIllegalFolderNameCharacters = pInput.Replace("<", "").Replace(">", "").Replace(":", "").Replace("/", "").Replace("\", "").Replace("|", "").Replace("?", "").Replace("*", "").Replace("""", "")

    End Function

    ''' <summary>
    ''' Returns the first non-empty album found and an empty string when no file has one. The
    ''' function's return value overwrites whatever the by-reference argument wrote into sAlbumName.
    ''' </summary>
    Private Function ProcessFolderMediaFiles(pDirectory As System.IO.DirectoryInfo, pPattern As String) As String
        'Check that Album / Artist Match
        'If the embedded pictures between tracks have changed then replace all with the top one in Album name sort
        Dim sAlbumName As String = ""
        Dim sArtistName As String = ""
        For Each fFile In pDirectory.GetFiles(pPattern)
            Application.DoEvents()
            If mSupportedTaggingFileMediaTypes.Contains(pPattern.Trim.ToLower) Then
                sAlbumName = GetAlbumNameFromTag(fFile.FullName, sAlbumName, sArtistName)
                If sAlbumName <> "" Then Exit For

            End If
        Next

        ProcessFolderMediaFiles = sAlbumName
    End Function

    ''' <summary>
    ''' Returns the album tag and hands back the first performer and the title through the reference
    ''' parameters. Unsupported extensions, unreadable files or TagLib errors leave all three empty,
    ''' and the caller then moves on to the next file.
    ''' </summary>
    Private Function GetAlbumNameFromTag(pFullFilePathName As String, ByRef pArtistName As String, ByRef pTitle As String) As String
        'From Tags
        Dim sExt As String = System.IO.Path.GetExtension(pFullFilePathName)
        Dim sArtist As String = ""
        Dim sAlbum As String = ""
        Dim sTitle As String = ""

        If mSupportedTaggingFileMediaTypes.Contains(sExt.ToLower) Then
            Try
                'NOTE that winamp 5.66 doees not recognise tags written by taglib-sharp unlike windows media player and Media Monkey
                Using tagFile = TagLib.File.Create(pFullFilePathName)
                    If Not tagFile Is Nothing Then
                        With tagFile
                            If Not .Tag.Title Is Nothing Then sTitle = GetString(.Tag.Title)
                            If Not .Tag.Album Is Nothing Then sAlbum = GetString(.Tag.Album)
                            If .Tag.Performers.Length > 0 Then
                                sArtist = GetString(.Tag.Performers(0))
                            End If
                        End With
                    End If
                End Using
            Catch ex As Exception
            End Try
        End If

        pTitle = sTitle
        pArtistName = sArtist
        GetAlbumNameFromTag = sAlbum
    End Function

End Class
