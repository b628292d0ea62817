' Gets chapter information for a media file by running ffprobe with -show_chapters and parsing its
' text output into MediaFileChapter objects. GetMediaFileChapters calls the runner and passes any
' non-empty output to the parser. Both steps catch their own errors and show a message, so a
' failure yields an empty or partial list instead of an exception.
Imports System.IO
Imports System.Text.Json
Imports System.Xml.Serialization
Imports DevExpress.XtraEditors

Public Class clsChapterHelper

    Friend Function GetMediaFileChapters(pFileName As String) As List(Of MediaFileChapter)

        Dim Chapters As List(Of MediaFileChapter) = New List(Of MediaFileChapter)
        ' An empty string here means ffprobe failed or printed nothing, and the empty list is
        ' returned.
        Dim strTOC As String = RunExeAndGeChaptersOutput(pFileName)
        If strTOC <> "" Then
            Chapters = ConvertStringToLisOfChapters(strTOC)

        End If
        Return Chapters
    End Function

    Private Function ConvertStringToLisOfChapters(pInfo As String) As List(Of MediaFileChapter)
        '        [CHAPTER]
        'id = 0
        'time_base = 1 / 1000
        'start = 0
        'start_time = 0.000000
        'end = 956630
        'end_time = 956.630000
        'TAG:title = Overture

        'As line ending are: CR /LF, let's keep all line info in this array

        Dim Chapters As List(Of MediaFileChapter) = New List(Of MediaFileChapter)
        ' A 1-based counter that increases with each "[CHAPTER]" header, including blocks that are
        ' never added.
        Dim ChapterIndex As Integer = 0
        Try

            Dim lines As List(Of String) = New List(Of String)

            If pInfo <> "" Then
                Using Reader As New StringReader(pInfo)
                    While Reader.Peek <> -1
                        ' Lines are trimmed so the exact comparisons and StartsWith checks below
                        ' ignore indentation and trailing whitespace.
                        lines.Add(Reader.ReadLine.ToString.Trim)
                    End While
                End Using


                For STRCount = 0 To lines.Count - 1
                    If lines(STRCount) = "[CHAPTER]" Then
                        Dim ChapterItem As MediaFileChapter = New MediaFileChapter
                        ChapterIndex += 1
                        ChapterItem.Index = ChapterIndex
                        ' Scans at most 16 lines after the header. A block with no "[/CHAPTER]" in
                        ' that range is dropped. Running past the last line throws, and the outer
                        ' Catch returns the chapters collected so far.
                        For LineNumber = 1 To 16
                            If lines(STRCount + LineNumber).StartsWith("start_time=") Then
                                ' Values are kept as the text after "=", e.g.
                                ' "start_time=956.630000" gives "956.630000".
                                ChapterItem.StartTime = lines(STRCount + LineNumber).Replace("start_time=", "").Trim
                            ElseIf lines(STRCount + LineNumber).StartsWith("end_time=") Then
                                ChapterItem.EndTime = lines(STRCount + LineNumber).Replace("end_time=", "").Trim
                            ElseIf lines(STRCount + LineNumber).StartsWith("id=") Then
                                ChapterItem.ChapterUID = lines(STRCount + LineNumber).Replace("id=", "").Trim
                            ElseIf lines(STRCount + LineNumber).StartsWith("TAG:title=") Then
                                ChapterItem.Title = lines(STRCount + LineNumber).Replace("TAG:title=", "").Trim
                            ElseIf lines(STRCount + LineNumber) = "[/CHAPTER]" Then
                                Try
                                    Chapters.Add(ChapterItem)
                                Catch ex As Exception
                                End Try
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If


        Catch ex As Exception
            XtraMessageBox.Show("Error in GetChapterListFromMP4File: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Chapters
    End Function

    Private Function RunExeAndGeChaptersOutput(pFileName As String) As String
        Dim StandardOut As String = ""
        Try
            Dim psi As ProcessStartInfo
            psi = New ProcessStartInfo()
            psi.FileName = IO.Path.Combine(AppContext.BaseDirectory, "ffprobe.exe")
            ' Chapter listings go to stdout, which is captured. The banner is suppressed, and
            ' stderr is read asynchronously.
            psi.Arguments = "-hide_banner -show_chapters -i " & Chr(34) & pFileName & Chr(34)
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.WindowStyle = ProcessWindowStyle.Hidden
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            ' UTF-8 decoding keeps non-ASCII chapter titles intact.
            psi.StandardOutputEncoding = System.Text.Encoding.UTF8

            Using Proc As New Process
                With Proc
                    .StartInfo = psi

                    .Start()
                    .BeginErrorReadLine()
                    StandardOut = .StandardOutput.ReadToEnd
                    .WaitForExit()
                End With
            End Using

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffprobe.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Whatever stdout was read before an exception is returned, which is "" if the process
        ' never started.
        Return StandardOut
    End Function
End Class
