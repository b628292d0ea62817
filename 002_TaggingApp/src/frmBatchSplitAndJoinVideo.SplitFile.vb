' Splits an MKV file into one part per chapter by running mkvmerge in the background, then leaves
' the "Output*.mkv" parts in the source file's folder. SplitMKVFile picks one of three routes from
' _UseTemporaryFolder and _CopySourceToTemp: write the parts beside the source, split from the
' original into the temporary folder, or copy the source there first and split the copy. Each
' blocking step (the mkvmerge run, copy, move) runs in its own task and is awaited, so the form
' stays responsive. Copy and move errors are shown in a message box rather than thrown.
Imports DevExpress.XtraEditors
Imports System.IO

Partial Public Class frmBatchSplitAndJoinVideo
    Inherits XtraForm

    Public Delegate Sub DebugPrintEventHandler(ptext As String)
    Public Delegate Sub ProgressChangedEventHandler(pProgress As Integer)

#Region " Private Methods "

    ''' <summary>
    ''' Returns False only when copying the source into the temporary folder fails; the outcome of
    ''' the split itself is not checked.
    ''' </summary>
    Private Async Function SplitMKVFile(pFileName As String) As Task(Of Boolean)

        Dim lFileInfo As New FileInfo(pFileName)

        Dim lWorkingPath As String = lFileInfo.Directory.FullName

        ' With no temporary folder, mkvmerge writes the parts straight into the source's folder,
        ' so nothing needs moving.
        If Not Me._UseTemporaryFolder Then

            Await Me.RunExeAndWaitSplit(pFileName, lWorkingPath)
            Return True
        End If

        If Me._CopySourceToTemp Then

            If (Await Me.CopyFile(pFileName, Path.Combine(Me._TemporaryFolder, lFileInfo.Name))) = 0 Then Return False

            Application.DoEvents()

            Await Me.RunExeAndWaitSplit(Path.Combine(Me._TemporaryFolder, lFileInfo.Name), Me._TemporaryFolder)

            Application.DoEvents()

            ' Clean up the source
            File.Delete(Path.Combine(Me._TemporaryFolder, lFileInfo.Name))

            Await Me.MoveAllOutputFiles(Me._TemporaryFolder, lWorkingPath)

        Else

            ' Here mkvmerge reads the original file where it is and writes only the parts to the
            ' temporary folder.
            Await Me.RunExeAndWaitSplit(pFileName, Me._TemporaryFolder)

            Application.DoEvents()

            Await Me.MoveAllOutputFiles(Me._TemporaryFolder, lWorkingPath)

        End If

        Return True

    End Function

    Private Async Function RunExeAndWaitSplit(pSelectedFile As String, pOutputPath As String) As Task(Of Boolean)

        Dim lExePath As String = Me._PathToMkvMergeExe
        ' mkvmerge numbers each split part after this base name, so the "Output*.mkv" search in
        ' MoveAllOutputFiles must stay in step with it. The source name in it keeps the parts of
        ' two sources in one folder apart.
        Dim lArguments As String = "--priority highest -o """ & Path.Combine(pOutputPath, "Output-" & Path.GetFileNameWithoutExtension(pSelectedFile) & ".mkv") & """ --split chapters:all """ & pSelectedFile & """ --no-chapters"

        ' LongRunning asks the scheduler for a dedicated thread, because RunExeBG blocks while
        ' mkvmerge runs; awaiting it keeps the UI thread free.
        Dim lTask As New Task(Sub() Me.RunExeBG(lExePath, lArguments), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask

        Return True
    End Function

    Private Async Function CopyFile(pSourceFile As String, pDestFile As String) As Task(Of Integer)

        Try

            ' Overwrite is on, so a file of the same name left in the temporary folder is
            ' replaced.
            Dim lTask As New Task(Sub() File.Copy(pSourceFile, pDestFile, True), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            lTask.Start()
            Await lTask

        Catch ex As Exception

            XtraMessageBox.Show("Error copying flle - " & ex.Message)
            Return 0

        End Try

        Return 1
    End Function

    Private Async Function MoveAllOutputFiles(pSourceFolder As String, DestinationFolder As String) As Task(Of Integer)

        'rename
        'what files are in the temp folder
        Dim lFileName As String = ""

        Try

            ' Every top-level file matching the part naming is moved, including any earlier parts
            ' still sitting in the folder.
            Dim lFiles() As String = Directory.GetFiles(pSourceFolder, "Output*.mkv", SearchOption.TopDirectoryOnly)

            For Each lFullFileName As String In lFiles

                If File.Exists(lFullFileName) Then

                    lFileName = Path.GetFileName(lFullFileName)

                    ' File.Move fails when the destination already exists, so an older part of the
                    ' same name is deleted first.
                    If File.Exists(Path.Combine(DestinationFolder, lFileName)) Then File.Delete(Path.Combine(DestinationFolder, lFileName))

                    Await Me.MoveFile(lFullFileName.ToString, Path.Combine(DestinationFolder, lFileName))

                End If

            Next

        Catch ex As Exception

            ' lFileName is the last file reached, so the message names the file being moved, or is
            ' blank if the folder listing failed.
            XtraMessageBox.Show("Error moving temp flle: " & lFileName & " - " & ex.Message)
            Return 0

        End Try

        Return 1
    End Function

    Private Async Function MoveFile(pSourceFile As String, pDestFile As String) As Task(Of Integer)

        Try

            Dim lTask As New Task(Sub() File.Move(pSourceFile, pDestFile), TaskCreationOptions.PreferFairness Or TaskCreationOptions.LongRunning)
            lTask.Start()
            Await lTask

        Catch ex As Exception

            XtraMessageBox.Show("Error moving temp flle: " & pSourceFile & " - " & ex.Message)

        End Try

        Return 1
    End Function

#End Region

End Class
