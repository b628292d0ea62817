' Splits a chaptered MP4 into one numbered Output-NN.mp4 per chapter beside the source file, and
' loads the output files for the current output mode into the mdtFiles grid table.
' LoadChaptersFromMP4andSplit reads chapter start times with MediaInfo and passes each chapter's
' start and length to SplitMP4IntoChaptersAndConvertToAudioFileUsingStream. It checks the shared
' _CancelProcessing flag around each split. GetOutputFilesAndLoadIntoGrid finds the Output-* files
' and, for MKV, runs mkvpropedit on each to remove chapters and, when needed, to move the default
' audio flag. Every external run goes through RunExeBGAndGetOutput, which turns an exception into
' a message box and a False result.
Imports System.IO
Imports System.IO.Path
Imports DevExpress
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Utils.Serialization
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports VelsaVo.clsEnums
Imports Newtonsoft.Json
Imports System.Text.Json
Imports System.Text.Encodings.Web
Imports System.Text.Unicode
Imports TagLib
Imports TaggingApp.clsDatabaseHelper
Imports TaggingApp.clsMMHDB
Imports TaggingApp.clsMMHDBMovieExtended
Imports TaggingApp.clsMMHDBMusicVideos
Imports Hqub.MusicBrainz.API.Entities
Imports MMHDatabase
Imports Microsoft.EntityFrameworkCore
Imports VelsaVo

Partial Public Class frmRenameMusicVideos
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Function GetOutputFilesAndLoadIntoGrid(pOutputPath As String) As Task(Of Boolean)
        'discover the files in the output folder and load into gridview

        If Me.mdtFiles.Rows.Count > 0 Then Me.mdtFiles.Rows.Clear()

        Dim sKind As String
        ' Any mode other than MKV or MP4 returns False with the table already emptied.
        Select Case _OutputMode
            Case "MKV"
                sKind = ".mkv"
            Case "MP4"
                sKind = ".mp4"
            Case Else
                Return False
        End Select

        Dim dir As New DirectoryInfo(pOutputPath)

        ' Zero-padded names make name order match chapter order, so Output-02 sorts before
        ' Output-10.
        For Each file As FileInfo In dir.GetFiles("Output-*" & sKind).OrderBy(Function(x) x.Name)
            Dim sDuration As String = modUtils.GetMediaFileDurationInMMSS(file.FullName)
            If _OutputMode = "MKV" Then
                ' A value of -1 or below skips the default-flag change, but chapters are still
                ' removed below.
                If _SelectedAudioStream > -1 Then
                    If _SelectedAudioStream <> _CurrentDefaultAudioStream Then
                        'run mkvpropedit to change default stream
                        Await ProcessFileForDefaultStreamChange(file.FullName)
                        Application.DoEvents()
                    Else
                        'only remove chapters
                        Await RunExeBGAndGetOutput(Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe"), Chr(34) & file.FullName & Chr(34) & " --chapters """"")
                    End If
                Else
                    Await RunExeBGAndGetOutput(Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe"), Chr(34) & file.FullName & Chr(34) & " --chapters """"")
                End If
            End If
            ' The file name fills the first two columns, the placeholders stay empty, and the
            ' MM:SS duration goes last.
            Me.mdtFiles.Rows.Add(file.Name, file.Name, file.Extension, pOutputPath, "", "", "", "", "", "", "", sDuration)
            ' The short delay yields to the UI message loop between files.
            Await Task.Delay(5)
        Next
        Await Task.Delay(5)
        Return True
    End Function

    ''' <summary>
    ''' Uses two mkvpropedit runs: the first clears the default flag on every audio track, and the
    ''' second sets it on the selected track. This order leaves exactly that track as the default.
    ''' The second run also strips chapters.
    ''' </summary>
    Private Async Function ProcessFileForDefaultStreamChange(pFilename As String) As Task(Of Integer)
        Dim sMKVPropEditCmdLine As String = Path.Combine(AppContext.BaseDirectory, "mkvpropedit.exe")
        Dim sMKVPropEditCmdLineArgs1 As String
        'for mkv files, run MKVPropedit to change default stream
        Dim streams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(pFilename)
        If streams IsNot Nothing Then
            Dim i As Integer = 1
            sMKVPropEditCmdLineArgs1 = Chr(34) & pFilename & Chr(34)
            ' mkvpropedit numbers audio tracks from a1, so three streams give a1, a2 and a3. Only
            ' the count of streams matters here.
            For Each _stream In streams
                sMKVPropEditCmdLineArgs1 &= " --edit track:a" & i & " --set flag-default=0"
                i += 1
            Next
            ' The text contains --edit only when at least one stream was found, so an empty list
            ' skips this run.
            If sMKVPropEditCmdLineArgs1.Contains("--edit") Then
                Await RunExeBGAndGetOutput(sMKVPropEditCmdLine, sMKVPropEditCmdLineArgs1)
            End If
        End If
        ' _SelectedAudioStream is zero-based here, so a selection of 1 becomes track:a2.
        Dim sMKVPropEditCmdLineArgs2 As String = Chr(34) & pFilename & Chr(34) & " --edit track:a" & _SelectedAudioStream + 1 & " --set flag-default=1 --chapters """""
        Await RunExeBGAndGetOutput(sMKVPropEditCmdLine, sMKVPropEditCmdLineArgs2)
        Return 1
    End Function


    Private Async Function RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String) As Task(Of Boolean)
        Try
            Await objRunMKVMergeWithProgress.RunExeBGAndGetOutputAsync(pExePathAndName, pCommandLineArgs)
            Return True
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program:  MKVmerge " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    Private Async Function LoadChaptersFromMP4andSplit(pFilePath As String, pAudioStream As Integer) As Task(Of Integer)
        Dim nCount As Integer = 1

        ' Resetting the flag keeps an earlier cancel from stopping this run.
        _CancelProcessing = False
        Dim pFInfo As New System.IO.FileInfo(pFilePath)
        Dim strOutputPath As String = pFInfo.Directory.FullName
        Dim bIsPCM As Boolean = False

        ' The PCM test ignores case, and its result is passed to each split.
        If _SelectedAudioStreamType.ToUpper.Contains("PCM") Then bIsPCM = True

        Try
            Using MI As New MediaInfo(pFilePath)
                ' MediaInfo exposes the menu's chapter entries as a range of field positions. The
                ' loop below visits nStart through nEnd-1.
                Dim nStart As Integer = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_Begin", InfoKind.Text, InfoKind.Name)
                Dim nEnd As Integer = MI.Get_(StreamKind.Menu, 0, "Chapters_Pos_End", InfoKind.Text, InfoKind.Name)
                Dim strChapter As String

                Me.ProgressBarControl1.Properties.Minimum = 0
                Me.ProgressBarControl1.Visible = True

                ' The bar advances one step per chapter.
                Me.ProgressBarControl1.Properties.Maximum = nEnd - nStart
                Dim nCurrentSecs As Single
                Dim nDuration As Single = 0

                For n As Integer = nStart To nEnd - 1
                    strChapter = modUtils.StripLanguagePrefix(MI.Get_(StreamKind.Menu, 0, n, InfoKind.Text).ToString)

                    If strChapter.Trim.Length = 0 Then
                        strChapter = "Chapter" & nCount.ToString()
                    End If
                    ' The entry's Name holds its start time, and its Text holds the title. For
                    ' example, "00:01:30" parses to 90 seconds.
                    nCurrentSecs = TimeSpan.Parse(MI.Get_(StreamKind.Menu, 0, n, InfoKind.Name).ToString).TotalSeconds
                    Application.DoEvents()
                    If _CancelProcessing Then Exit For
                    If n < nEnd Then
                        ' The next entry's start marks the end of this chapter. An empty result
                        ' gives a length of 0.
                        Dim strNextChapter As String = MI.Get_(StreamKind.Menu, 0, n + 1, InfoKind.Name).ToString
                        If strNextChapter = "" Then
                            nDuration = 0
                        Else
                            ' For example, a chapter starting at 00:01:30 with the next at
                            ' 00:04:00 gets 240 - 90 = 150 seconds.
                            nDuration = CSng(TimeSpan.Parse(strNextChapter).TotalSeconds) - nCurrentSecs
                        End If

                        'do the split of the MP4 file here

                        Dim sDuration As String = modUtils.GetMediaFileDurationInMMSS(Path.Combine(strOutputPath, $"Output-{nCount.ToString.PadLeft(2, "0"c)}.mp4"))

                        ' Chapter 3 is written to Output-03.mp4, which matches the Output-*
                        ' pattern that GetOutputFilesAndLoadIntoGrid scans.
                        Await Me.SplitMP4IntoChaptersAndConvertToAudioFileUsingStream(pFilePath, pAudioStream, Path.Combine(strOutputPath, $"Output-{nCount.ToString.PadLeft(2, "0"c)}.mp4"),
                                                                                      nCurrentSecs, nDuration, bIsPCM)
                        Me.ProgressBarControl1.Increment(1)

                        Application.DoEvents()
                    End If

                    ' This second check stops the loop after the current split has finished.
                    If _CancelProcessing Then Exit For

                    ' Numbering starts at 1 and rises once per chapter.
                    nCount += 1

                Next
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in LoadChaptersFromOriginalMKV:  " & ex.Message)
        End Try
        ' Controls are restored and the bar is hidden whether the loop finished, was cancelled or
        ' failed. The result is 1 in every case.
        Me.EnableDisableControls()
        Me.ProgressBarControl1.Visible = False
        Return 1
    End Function

End Class
