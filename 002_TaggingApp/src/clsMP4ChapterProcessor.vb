Imports System.Globalization
Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors

''' <summary>
''' Reads and writes the chapters of MP4/M4A files. Chapters are read with ffprobe (through
''' clsChapterHelper) and written by remuxing the file with ffmpeg and an FFMETADATA chapter list;
''' the streams are copied, never re-encoded.
''' </summary>
Public Class clsMP4ChapterProcessor

    ''' <summary>
    ''' Chapters with times as "hh:mm:ss.fff", the form the CUE writers read. An empty list when
    ''' the file has none.
    ''' </summary>
    Public Function GetChapterListFromMP4File(pFileName As String) As List(Of clsChapter)
        Dim lChapters As New List(Of clsChapter)
        For Each lChapter As MediaFileChapter In New clsChapterHelper().GetMediaFileChapters(pFileName)
            Dim lStart As Double = ToSeconds(lChapter.StartTime)
            Dim lEnd As Double = ToSeconds(lChapter.EndTime)
            lChapters.Add(New clsChapter With {
                          .ChapterNo = lChapter.Index,
                          .ChapterName = If(lChapter.Title, ""),
                          .StartTime = ToTimeString(lStart),
                          .EndTime = ToTimeString(lEnd),
                          .Duration = ToTimeString(Math.Max(0, lEnd - lStart))})
        Next
        Return lChapters
    End Function

    ''' <summary>
    ''' After a join, writes one chapter per source file (in the order they were joined) into the
    ''' joined file, titled with the source's file name.
    ''' </summary>
    Public Async Function SaveMP4ChaptersForMergedFileList(pListOfFiles As List(Of String), pOutputFile As FileInfo) As Task(Of Boolean)
        Dim lChapters As New List(Of Tuple(Of Double, Double, String))
        Dim lStart As Double = 0
        For Each lFile In pListOfFiles
            Dim lDuration As Double = Await Task.Run(Function() GetDurationInSeconds(lFile))
            lChapters.Add(Tuple.Create(lStart, lStart + lDuration, Path.GetFileNameWithoutExtension(lFile)))
            lStart += lDuration
        Next
        Return Await Task.Run(Function() WriteChapters(pOutputFile, lChapters))
    End Function

    ''' <summary>
    ''' Writes the chapters shown in the chapter editor's grid (columns StartTimeDec in seconds and
    ''' Title, in grid order) into the file. A chapter ends where the next starts; the last ends
    ''' with the file.
    ''' </summary>
    Public Async Function SaveMP4Chapters(pGridView As DevExpress.XtraGrid.Views.Grid.GridView, pWorkingFile As FileInfo) As Task(Of Boolean)
        Dim lRows As New List(Of Tuple(Of Double, String))
        For i As Integer = 0 To pGridView.RowCount - 1
            Dim lRow As DataRow = pGridView.GetDataRow(i)
            If lRow Is Nothing Then Continue For
            Dim lSecs As Double = 0
            If lRow("StartTimeDec") IsNot DBNull.Value Then lSecs = CDbl(lRow("StartTimeDec"))
            lRows.Add(Tuple.Create(lSecs, If(lRow("Title") Is DBNull.Value, "", lRow("Title").ToString)))
        Next
        Dim lDuration As Double = Await Task.Run(Function() GetDurationInSeconds(pWorkingFile.FullName))
        Dim lChapters As New List(Of Tuple(Of Double, Double, String))
        For i As Integer = 0 To lRows.Count - 1
            Dim lEnd As Double = If(i < lRows.Count - 1, lRows(i + 1).Item1, lDuration)
            lChapters.Add(Tuple.Create(lRows(i).Item1, lEnd, lRows(i).Item2))
        Next
        Return Await Task.Run(Function() WriteChapters(pWorkingFile, lChapters))
    End Function

    ''' <summary>
    ''' Remuxes pFile with the chapters given (start, end in seconds, title) replacing its own. Only
    ''' video and audio are mapped: the old chapter text track is a data stream the MP4 muxers refuse.
    ''' </summary>
    Private Function WriteChapters(pFile As FileInfo, pChapters As List(Of Tuple(Of Double, Double, String))) As Boolean
        Dim lMetaFile As String = Path.Combine(pFile.Directory.FullName, Path.GetFileNameWithoutExtension(pFile.Name) & "-chapters.txt")
        Dim lTempFile As String = Path.Combine(pFile.Directory.FullName, Path.GetFileNameWithoutExtension(pFile.Name) & "-temp" & pFile.Extension)
        Try
            Dim lText As New StringBuilder(";FFMETADATA1" & vbLf)
            For Each lChapter In pChapters
                lText.Append("[CHAPTER]" & vbLf & "TIMEBASE=1/1000" & vbLf)
                lText.Append("START=" & CLng(lChapter.Item1 * 1000) & vbLf)
                lText.Append("END=" & CLng(lChapter.Item2 * 1000) & vbLf)
                ' FFMETADATA escapes = ; # \ and line breaks with a backslash.
                lText.Append("title=" & System.Text.RegularExpressions.Regex.Replace(lChapter.Item3, "([=;#\\\n])", "\$1") & vbLf)
            Next
            File.WriteAllText(lMetaFile, lText.ToString, New UTF8Encoding(False))

            If File.Exists(lTempFile) Then File.Delete(lTempFile)
            RunExe("ffmpeg.exe", "-hide_banner -y -i """ & pFile.FullName & """ -i """ & lMetaFile & """ -map 0:v? -map 0:a -map_metadata 0 -map_chapters 1 -c copy """ & lTempFile & """")

            If File.Exists(lTempFile) AndAlso New FileInfo(lTempFile).Length > 0 Then
                File.Delete(pFile.FullName)
                File.Move(lTempFile, pFile.FullName)
                Return True
            End If
            Return False
        Catch ex As Exception
            XtraMessageBox.Show("Error saving MP4 chapters: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Try
                If File.Exists(lMetaFile) Then File.Delete(lMetaFile)
                If File.Exists(lTempFile) Then File.Delete(lTempFile)
            Catch ex As Exception
            End Try
        End Try
    End Function

    Private Function GetDurationInSeconds(pFileName As String) As Double
        Dim lValue As Double = 0
        Double.TryParse(RunExe("ffprobe.exe", "-v error -show_entries format=duration -of default=noprint_wrappers=1:nokey=1 """ & pFileName & """").Trim,
                        NumberStyles.Float, CultureInfo.InvariantCulture, lValue)
        Return lValue
    End Function

    ''' <summary>Runs a tool from the program folder and returns what it wrote to stdout.</summary>
    Private Function RunExe(pExeName As String, pArguments As String) As String
        Dim lOutput As String = ""
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                lProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, pExeName)
                lProcess.StartInfo.Arguments = pArguments
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                lOutput = lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & pExeName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lOutput
    End Function

    Private Shared Function ToSeconds(pText As String) As Double
        Dim lValue As Double = 0
        Double.TryParse(If(pText, ""), NumberStyles.Float, CultureInfo.InvariantCulture, lValue)
        Return lValue
    End Function

    ''' <summary>128.5 gives "00:02:08.500".</summary>
    Private Shared Function ToTimeString(pSeconds As Double) As String
        Return TimeSpan.FromMilliseconds(Math.Round(pSeconds * 1000)).ToString("hh\:mm\:ss\.fff")
    End Function
End Class
