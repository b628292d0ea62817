' Runs HEVC conversion, or a stats-only update, over the media folders selected in GridView1,
' showing progress as it goes. The selected DataRows are gathered first and marked Pending. Each
' folder is then passed in turn to clsConvertToHEVC.ProcessMediaFilesInDirectory, and its Copied
' column moves through Copying to Completed. The form fields mCancelProcessing,
' mNoOfSelectedFolders and mCurrentCopyFolder are shared with the rest of the form.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports MMHDatabase
Imports Newtonsoft.Json
Imports TagLib

Partial Public Class frmFileManager
  Inherits XtraForm

  <DebuggerStepThrough()>
  Private Async Sub frmFileManager_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    ' wait a few ms to prevent two CLOSING messages being received (not sure why it happens...)
    Await Task.Delay(400)

  End Sub

  <DebuggerStepThrough()>
  Private Async Sub btnRenameFolders_Click(sender As Object, e As EventArgs) Handles btnRenameFolders.Click

    ' Runs the full conversion, because pJustUpdateStats is left False.
    Await ConvertToHEVC()

  End Sub

  <DebuggerStepThrough()>
  Private Async Sub btnUpdateMKVStats_Click(sender As Object, e As EventArgs) Handles btnUpdateMKVStats.Click

    ' Passing True runs the stats-only update instead of a conversion.
    Await ConvertToHEVC(True)

  End Sub

  ''' <summary>
  ''' Returns True on every path, including when nothing is selected.
  ''' </summary>
  Private Async Function ConvertToHEVC(Optional pJustUpdateStats As Boolean = False) As Task(Of Boolean)

    lblProgressInfo.Visible = True
    lblProgressInfo.Text = "Converting..."
    Dim tblist As New ArrayList

    ' Negative row handles are skipped, so only real data rows are queued.
    For i As Integer = 0 To GridView1.SelectedRowsCount - 1
      If GridView1.GetSelectedRows()(i) >= 0 AndAlso GridView1.IsGroupRow(i) = False Then
        tblist.Add(GridView1.GetDataRow(GridView1.GetSelectedRows()(i)))
        DirectCast(tblist(tblist.Count - 1), DataRow)("Copied") = "Pending"
      End If
    Next i
    mNoOfSelectedFolders = tblist.Count
    lblProgressInfo.Text = ""

    If mNoOfSelectedFolders = 0 Then
      XtraMessageBox.Show("You must Select at least one media folder to Process", "Error", MessageBoxButtons.OK)
      Return True
    End If

    oHEVC = New clsConvertToHEVC
    ' Resets the flag so an earlier cancel does not stop this run. It is checked before and after
    ' each folder, so a folder that has started always finishes.
    mCancelProcessing = False
    ProgressBar1.Visible = True
    lblProgressInfo.Visible = True
    lblCurrentFolder.Visible = True
    ProgressBar1.EditValue = 0
    ProgressBar1.Properties.Maximum = mNoOfSelectedFolders
    btnCancel.Enabled = True
    Dim lNoOfFoldersProcessed As Integer = 0
    Dim lCopyCounter As Integer = 0
    Dim rw As DataRow
    For i As Integer = 0 To tblist.Count - 1
      rw = DirectCast(tblist(i), DataRow)
      If mCancelProcessing Then Exit For
      lCopyCounter += 1
      lblProgressInfo.Text = $"Copying {lCopyCounter} of {mNoOfSelectedFolders}"
      rw("Copied") = "Copying"
      ' Commits the status change so the row does not stay marked as modified.
      rw.AcceptChanges()
      mCurrentCopyFolder = rw("Folder").ToString
      lblCurrentFolder.Text = mCurrentCopyFolder
      ' Lets the grid and labels repaint before the awaited folder work starts.
      Application.DoEvents()
      Dim di As New DirectoryInfo(rw("Folder"))
      If pJustUpdateStats Then
        ' In stats-only mode, a folder whose Video text already contains "b/s)" is skipped but
        ' still marked Completed.
        If GetString(rw("Video")).Contains("b/s)") = False Then
          Await oHEVC.ProcessMediaFilesInDirectory(di, pJustUpdateStats)
        End If
      Else
        Await oHEVC.ProcessMediaFilesInDirectory(di, pJustUpdateStats)
      End If
      rw("Copied") = "Completed"
      rw.AcceptChanges()
      lNoOfFoldersProcessed += 1
      ProgressBar1.Properties.Maximum = mNoOfSelectedFolders
      If mCancelProcessing Then Exit For
      ' Any error from setting the progress value is ignored so the loop continues.
      Try
        ProgressBar1.EditValue = lNoOfFoldersProcessed
      Catch Ex As Exception
      End Try
    Next i

    If mCancelProcessing Then
      XtraMessageBox.Show("Copy Cancelled by User", "Info", MessageBoxButtons.OK)
    Else
      XtraMessageBox.Show("Copy Completed", "Info", MessageBoxButtons.OK)
    End If
    ProgressBar1.Visible = False
    lblProgressInfo.Visible = False
    lblCurrentFolder.Visible = False
    btnCancel.Enabled = False

    Return True

  End Function

End Class
