' Helpers that both programs (TaggingApp and PriraVan) share; each helper adds only its own members here.
Partial Public Module modUtils
    ' ---- added for PriraVan (helper "priravan"); written from the callers in 004_PriraVan and 002_TaggingApp ----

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

End Module
