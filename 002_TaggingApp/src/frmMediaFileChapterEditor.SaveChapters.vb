' Saves the chapter editor's work in several forms: chapters and tags written back into the
' Matroska file, MP4 chapters built from the grid, an exported chapter text file, and CUE output
' created per audio stream. They share the form's state: the chapter table mdtFiles, the working
' file path mWorkingFile, the last-used folder mLastFolder and the list _AudioStreams. The export
' and CUE handlers run CheckValidChapters before writing anything.
Imports System.IO
Imports DevExpress.XtraBars.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Partial Public Class frmMediaFileChapterEditor
    Inherits XtraForm

#Region "Save File"


    ''' <summary>
    ''' Returns True only when oMatroskaFile reports success. A reported failure or an exception
    ''' shows a message and falls through to False.
    ''' </summary>
    Private Async Function SaveChaptersAndTags() As Task(Of Boolean)

        Try
            If oMatroskaFile.SaveChaptersAndTags Then
                XtraMessageBox.Show("Chapters saved to original file", "Information", MessageBoxButtons.OK)
                Return True
            End If

            XtraMessageBox.Show("Chapters could not be saved to original file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        Return False

    End Function

#End Region

#Region "Matroska and MP4 Support"

    Private Async Function SaveMP4Chapters(ByVal pWorkingFile As IO.FileInfo) As Task(Of Boolean)
        Try

            mLastFolder = pWorkingFile.Directory.FullName

            Dim oMP4ChapterEditor As New clsMP4ChapterProcessor

            ' The processor reads the chapter rows directly from GridView1, not from mdtFiles.
            Dim lResult = Await oMP4ChapterEditor.SaveMP4Chapters(GridView1, pWorkingFile)

            ' The short await yields to the UI before the progress bar is hidden. An exception
            ' skips this, so the bar stays visible in that case.
            Await Task.Delay(10)

            ProgressBarControl1.Visible = False

            Return lResult

        Catch ex As Exception
            XtraMessageBox.Show("Error in SaveMP4Chapters: " & ex.Message)
        End Try

        Return False

    End Function

#End Region

    Private Async Sub btnSaveChapterFile_Click(sender As Object, e As EventArgs) Handles btnSaveChapterFile.Click
        ' With an empty list, either answer to the prompt ends the handler without writing a file.
        If mdtFiles.Rows.Count = 0 Then
            Dim lResult = XtraMessageBox.Show("No Chapters in the list. Do you want Remove all chapters from the file?", "Remove Chapters", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If lResult = Windows.Forms.DialogResult.Yes Then
                Return
            Else
                XtraMessageBox.Show("Cannot save a Chapter file. No chapters in list")
                Return
            End If
        End If

        If Not CheckValidChapters() Then Return

        Dim lFI As New IO.FileInfo(mWorkingFile)

        Dim lOutputFolder As String = lFI.Directory.FullName

        mLastFolder = lOutputFolder

        ' The file is written beside the working file under a fixed name. The confirmation appears
        ' only when creation returns True.
        If CreateTemporaryMKVChapterFileFromGrid(lFI, "ChaptersExported.txt") Then
            XtraMessageBox.Show("Chapter file Saved: " & Path.Combine(mLastFolder, "ChaptersExported.txt"))
        End If

        Await Task.Delay(10)

    End Sub


    Private Async Sub btnSaveCue_Click(sender As Object, e As EventArgs) Handles btnSaveCue.Click
        If mdtFiles.Rows.Count = 0 Then
            XtraMessageBox.Show("Cannot create CUE. No chapters in list")
            Return
        End If

        ' _AudioStreams being Nothing is treated as "no audio". An empty list passes here and
        ' returns later, at the final Else branch.
        If _AudioStreams Is Nothing Then
            XtraMessageBox.Show("There are no Audio Streams in this file", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If Not CheckValidChapters() Then Return

        Dim lWorkingFile As New FileInfo(mWorkingFile)


        Dim lSelectedStreams As List(Of clsAudioStream)
        If _AudioStreams.Count > 1 Then
            Dim lAudioStreamSelector As New frmSelectAudioStream("MultiSelect+SelectAudioExtractType")
            lAudioStreamSelector.FileName = ""
            lAudioStreamSelector.StreamSelectMode = "MultSelect"
            lAudioStreamSelector.AudioStreams = _AudioStreams
            lAudioStreamSelector.OutputFormat = "MKV"

            Dim lResult = lAudioStreamSelector.ShowDialog(Me)
            ' SelectedStreams is read before Dispose so the selection survives the dialog.
            lSelectedStreams = lAudioStreamSelector.SelectedStreams
            lAudioStreamSelector.Dispose()
            If lResult = Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            ' With nothing selected, the whole file is processed once. The empty list then makes
            ' the loop below do nothing.
            If lSelectedStreams.Count = 0 Then
                Await MatroskaSaveAsAndCUECreation(lWorkingFile, Nothing, True, False)
            Else

            End If
        ElseIf _AudioStreams.Count = 1 Then
        Else
            Return
        End If

        ' With exactly one stream no dialog is shown, lSelectedStreams stays Nothing, and the file
        ' is processed once without a specific stream.
        If lSelectedStreams Is Nothing Then
            Await MatroskaSaveAsAndCUECreation(lWorkingFile, Nothing, True, False)
        Else
            For Each pStream In lSelectedStreams
                Await MatroskaSaveAsAndCUECreation(lWorkingFile, pStream, True, False)
            Next
        End If

    End Sub


End Class
