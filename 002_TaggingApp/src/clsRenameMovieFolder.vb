' Appends a release year to movie folder names and to the media files inside them. StartProcessing
' looks only at the direct subfolders of the start folder, skipping hidden, system and recycle-bin
' folders. ProcessMovieDirectory leaves a folder alone if its name already ends in a bracketed
' year, if its NFO file gives no year, or if the target name already exists. Otherwise
' ProcessMovieMediaFiles renames the media files and their side files, and then the folder itself
' is moved to its new name.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports DevExpress.XtraEditors

Public Class clsRenameMovieFolder

  Private mRootFolderName As String
  Private mSupportedMovieFileTypes As String = "*.m2ts *.mkv *.vob *.mp4 *.avi"

  Public Sub StartProcessing(pStartFolder As String)

    If Not Directory.Exists(pStartFolder) Then
      XtraMessageBox.Show("Start Folder does Not exist", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return
    End If
    mRootFolderName = pStartFolder
    Dim myFolder = New DirectoryInfo(pStartFolder)
    For Each subDir In myFolder.GetDirectories()
      If (subDir.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And subDir.Name <> "$RECYCLE.BIN" Then
        ProcessMovieDirectory(subDir)
      End If
    Next
  End Sub

  Private Sub ProcessMovieDirectory(pDirectory As DirectoryInfo)
    Dim mLongName As String = pDirectory.Name

    'See if Directory Name has year at End.
    Dim mYear As String = GetYearFromEnddOfName(mLongName)
    If mYear <> "" Then
      'All ready processed
      Exit Sub
    End If

    'See if Year can be got from movie.nfo
    mYear = GetYearFromMovieNFO(pDirectory)
    If mYear = "" Then
      Exit Sub
    End If

    'Check rename folder can be done
    Dim mNewFolderName As String = mLongName & " (" & mYear & ")"
    Dim mNewPathAndFolderName As String = Path.Combine(pDirectory.Parent.FullName, mNewFolderName)
    If Directory.Exists(mNewPathAndFolderName) = True Then
      Exit Sub
    End If

    ' Files are renamed before the folder move, while their paths still sit under the old folder
    ' name.
    ProcessMovieMediaFiles(pDirectory, mYear)

    Directory.Move(pDirectory.FullName, mNewPathAndFolderName)

  End Sub

  Private Sub ProcessMovieMediaFiles(pDirectory As DirectoryInfo, Year As String)
    Dim mSongTitle As String = ""
    For Each mFile In pDirectory.GetFiles("*.*")
      Application.DoEvents()
      ' The extension is searched case-sensitively within the type list. A file already ending in
      ' a year is left alone, and so is one whose new name already exists. Otherwise Alien.mkv
      ' with year 1979 becomes Alien (1979).mkv, and Alien.nfo, Alien-poster.jpg and
      ' Alien-fanart.jpg follow if present.
      If mFile.Extension <> "" AndAlso mSupportedMovieFileTypes.Contains(mFile.Extension) Then
        mSongTitle = Path.GetFileNameWithoutExtension(mFile.Name)
        Dim mYear As String = GetYearFromEnddOfName(mSongTitle)
        If mYear = "" Then
          Dim mNewMovieNameAndPath As String = Path.Combine(mFile.DirectoryName, mFile.Name.Replace(mFile.Extension, "") & " (" & Year & ")")
          If File.Exists(mFile.FullName.Replace(mFile.Extension, "") & " (" & Year & ")" & mFile.Extension) = False Then
            Directory.Move(mFile.FullName, mNewMovieNameAndPath & mFile.Extension)
            If File.Exists(mFile.FullName.Replace(mFile.Extension, ".nfo")) = True Then
              Directory.Move(mFile.FullName.Replace(mFile.Extension, ".nfo"), mNewMovieNameAndPath & ".nfo")
            End If
            If File.Exists(mFile.FullName.Replace(mFile.Extension, "-poster.jpg")) = True Then
              Directory.Move(mFile.FullName.Replace(mFile.Extension, "-poster.jpg"), mNewMovieNameAndPath & "-poster.jpg")
            End If
            If File.Exists(mFile.FullName.Replace(mFile.Extension, "-fanart.jpg")) = True Then
              Directory.Move(mFile.FullName.Replace(mFile.Extension, "-fanart.jpg"), mNewMovieNameAndPath & "-fanart.jpg")
            End If
          End If
        End If
      End If
    Next
  End Sub

  Private Function GetYearFromEnddOfName(pFolderName As String) As String
    ' The name must end in "(" plus four digits plus ")": "Alien (1979)" has length 12, a "(" at
    ' index 6 and "1979" from index 7, so it returns 1979.
    If pFolderName.EndsWith(")") Then
      Dim mNameLen As Integer = pFolderName.Length
      If mNameLen > 6 Then
        If pFolderName.Substring(mNameLen - 6, 1) = "(" Then
          Dim mTestValue As String = pFolderName.Substring(mNameLen - 5, 4)
          If Regex.Matches(mTestValue, "[0-9]{4}").Count > 0 Then
            Return mTestValue
          End If
        End If
      End If
    End If
    Return ""
  End Function

  Private Function GetYearFromMovieNFO(pDirectory As DirectoryInfo) As String
    Dim mSeriesName As String = pDirectory.Name
    ' The NFO must share the folder's name; its root element must be movie with a year child
    ' element, and a missing element or unreadable XML throws, which is caught and turns into an
    ' empty string. The year text is not checked for digits.
    Dim mNFOfileName As String = Path.Combine(pDirectory.FullName, mSeriesName & ".nfo")
    Try
      If File.Exists(mNFOfileName) Then
        Dim telementXmlDoc As New XmlDocument()
        telementXmlDoc.Load(mNFOfileName)
        Return telementXmlDoc.SelectSingleNode("movie")("year").InnerText
      End If
      Return ""
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Private Function RemoveIllegalFolderNameCharacters(pInput As String) As String
    ' Strips the characters < > : / \ | ? * and the double quote, which Windows does not allow in
    ' folder names.
    Return pInput.Replace("<", "").Replace(">", "").Replace(":", "").Replace("/", "").Replace("\", "").Replace("|", "").Replace("?", "").Replace("*", "").Replace(
      """", "")
  End Function

End Class
