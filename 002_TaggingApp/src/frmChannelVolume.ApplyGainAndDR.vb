Imports System.IO
Imports System.Threading
Imports NAudio.Wave
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Extensions
Imports TagLib.Riff
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports DevExpress.XtraCharts
Imports System.Drawing.Imaging
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Data.Async.Helpers
Imports System.Drawing.Text
Imports System.Security.Cryptography
Imports System.Collections.Concurrent

Partial Public Class frmChannelVolume

	Private Async Sub btnApplyGain_Click(sender As Object, e As EventArgs) Handles btnApplyGain.Click


		' The combo is editable, so only text that exactly matches one of these three captions,
		' after trimming, starts a run. Anything typed by hand ends up in Case Else.
		Select Case cboOutputFiles.Text.Trim   ' an editable combo
			Case "Overwrite Source Files"
				_BackUpParentFolder = ""
			Case "Remix Folder (under Source)"
				_BackUpParentFolder = "#REMIXED#"
			Case "User Defined Folder"
				If txtDestination.Text.Trim <> "" Then
					If Directory.Exists(txtDestination.Text.Trim) = True Then
						_BackUpParentFolder = txtDestination.Text.Trim()
					Else
						XtraMessageBox.Show("User Defined Output Folder does not exist: " & txtDestination.Text.Trim, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Exit Sub
					End If
				Else
					XtraMessageBox.Show("No User Defined Output Folder selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Exit Sub
				End If
			Case Else
				_BackUpParentFolder = ""
				XtraMessageBox.Show("No Output (Remixed) Option is set", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
				Exit Sub
		End Select

		' This is set before the trailing backslash is removed. An empty value means the sources
		' are overwritten, and the completion message below relies on that.
		gVolumeBackupLocation = _BackUpParentFolder

		' A folder such as "C:\Out\" is stored as "C:\Out".
		If _BackUpParentFolder.EndsWith("\") Then _BackUpParentFolder = _BackUpParentFolder.Substring(0, _BackUpParentFolder.Length - 1)

		'save above
		ConfigManager.Write("LastVolOutputFileLoc", cboOutputFiles.Text.Trim)
		ConfigManager.Write("LastVolumeOutputFolder", txtDestination.Text.Trim)


		' Save number of concurrent processes
		_NoOfProcessors = Convert.ToInt32(SpinEditProcessors.Value)

		ConfigManager.Write("VolumeNoOfProcesses", _NoOfProcessors)

		ConfigManager.Persist()


		'###
		With ProgressBarControl1
			.Properties.Minimum = 0
			' The maximum counts every control, including those that are skipped.
			.Properties.Maximum = mVolumeControls.Count
			.EditValue = 0
			.Visible = True
		End With

		' Set DRC target decibels
		If gLimiterMode = 3 Then
			gLimiterUserTarget = spinLimiterTarget.Value
		End If
		gLimiterUserTarget = spinLimiterTarget.Value

		'#######
		Dim ListOfTasks As New List(Of Task)

		Dim UpdatedFlacCount As Integer = 0
		Dim NotUpdatedFlacCount As Integer = 0

		' The spin value must be at least 1. With 0 free slots, the first WaitAsync never
		' completes.
		Dim throttler As New SemaphoreSlim(_NoOfProcessors)

		For Each vChan In Me.mVolumeControls


			If vChan.EditGainAllowed = True Then
				UpdatedFlacCount = UpdatedFlacCount + 1

				'control the number of triggered processes
				Await throttler.WaitAsync()

				ListOfTasks.Add(Task.Run(Async Sub()
											 Try

												 Dim success = Await vChan.GetAudioFileStats()

												 ' The gain runs on the UI thread, as the file's own Apply button does; the task waits for it.
												 Dim lApply As Task(Of Boolean) = Nothing
												 vChan.Invoke(Sub() lApply = vChan.ApplyGainToFile(_BackUpParentFolder))
												 Await lApply

												 ' Invoke on UI thread to safely update the progress bar.
												 ProgressBarControl1.BeginInvokeSafe(
										   Sub()
											   ProgressBarControl1.Increment(1)
										   End Sub)
											 Finally
												 ' The slot is released in Finally so that a failing
												 ' file still frees it. Otherwise later WaitAsync
												 ' calls would stall.
												 throttler.Release() ' Release the semaphore slot.
											 End Try
										 End Sub))

			Else
				' Removed if user selected "No Channel for skip checks needed.
				'Stage x: No File or Gain value of 0 for all channels. It has been skipped and not updated..

				NotUpdatedFlacCount = NotUpdatedFlacCount + 1

			End If

		Next


		' Wait for all tasks to complete.
		Await Task.WhenAll(ListOfTasks)

		' Optionally introduce a short delay to ensure all UI updates complete.
		Await Task.Delay(200)

		' Adjust the UI after processing is complete.
		Me.ProgressBarControl1.Visible = False


		Dim NotUpdatedMsg As String

		' When nothing was skipped, NotUpdatedMsg stays Nothing, which VB concatenates as an empty
		' string.
		If NotUpdatedFlacCount > 0 Then
			NotUpdatedMsg = vbCrLf & vbCrLf & NotUpdatedFlacCount.ToString & " files Not updated (Not FLAC or WAV)"
		End If

		If gVolumeBackupLocation = "" Then
			ShowAutoCloseMessageBox("Completed: Updated " & UpdatedFlacCount & " files." & vbCrLf & vbCrLf & "(files with Gain = 0 for all channels were not updated)" & vbCrLf & vbCrLf &
								 "The file audio statistics shown in this dialog have been updated with new file data as the" & vbCrLf & "original source files were overwritten." & NotUpdatedMsg, 5000)

		Else
			ShowAutoCloseMessageBox("Completed: Updated " & UpdatedFlacCount & " files." & vbCrLf & vbCrLf & "(files with Gain = 0 for all channels were not updated)" & vbCrLf & vbCrLf &
								 "The file audio statistics shown in this dialog have NOT been updated with new file data as the" & vbCrLf & "original files were NOT overwritten. You should re-open the new files to view your volume changes." & NotUpdatedMsg, 5000)
		End If

	End Sub

	'	 $$$$$$$$$$$$$$$$$$$$$$$$$$
	Private Async Function CalculateDRforAllfiles() As Task(Of Boolean)

		' The count starts at 1 so that the first file only records its folder.
		Dim fileCount As Integer = 1

		Dim channelsCount As Integer = 0

		Dim sum As Single = 0.0
		Dim prevFolderName As String = ""

		Dim bFilesAreInTheSameFolder As Boolean = True

		Try

			For Each fileChannels As uctrlChannelVolumes In mVolumeControls

				Dim Folder = New IO.FileInfo(fileChannels.FileName).Directory.FullName

				If fileCount = 1 Then
					prevFolderName = Folder

				Else
					If prevFolderName <> Folder Then  ' __ all files must be in the same folder to calculate an average DR
						bFilesAreInTheSameFolder = False
					End If

				End If

				prevFolderName = Folder

				' Channels with DR 0 add nothing to the sum and are left out of channelsCount.
				' Example: 10, 12 and 0 give 22 / 2 = 11.0.
				sum = sum + fileChannels.DR

				If fileChannels.DR > 0 Then
					channelsCount = channelsCount + 1  ' __ this allows for a file that has just one or more channels with a DR (the others could till be calculating)
				End If

				fileCount = fileCount + 1

			Next

			' Mixed folders hide the label and return before any DR file is written.
			If bFilesAreInTheSameFolder = False Then
				lblDR.Visible = False
				Me.Invalidate()
				Return False
			End If

			' Sum is a Single, so when no channel is above zero this is 0 / 0, which gives NaN
			' rather than an exception.
			Dim DRaverage As Double = Math.Round(sum / channelsCount, 1, MidpointRounding.AwayFromZero)

			' The average is rounded twice, first to one decimal and then to a whole number.
			' Example: 10.46 becomes 10.5 and then DR11, while a single rounding would give DR10.
			lblDR.Text = "DR" & Math.Round(DRaverage, MidpointRounding.AwayFromZero).ToString

			' The bands test the one-decimal average. Each upper bound is exclusive, except the
			' first, which includes 6.5.
			Select Case DRaverage
				Case <= 6.5 '0 To 6 # FF0000 bright red
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF0000")
				Case < 7.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF3200")
				Case < 8.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF5000") '  Start of red /  grayish
				Case < 9.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#FF9600")
				Case < 10.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#FFD100")   ' 9 To 10 = #FFD100  orange/yellow grayish
				Case < 11.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#C8FF00")
				Case < 12.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#96FF00")
				Case < 13.5
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#46FF00") '  yellow green
				Case Else
					lblDR.BackColor = System.Drawing.ColorTranslator.FromHtml("#14FF14")   ' 13 And above = #14FF14   ' brigher green
			End Select

			If _AutoSaveDRfile = True Then
				Call CreateDRFileForAlbum()
			End If

		Catch ex As Exception

		End Try

		' Introduce a short delay to ensure all UI updates complete.
		Await Task.Delay(5)

		lblDR.Visible = True
		Me.Invalidate()

		Return True

	End Function

	'########################
	' $$$$$$$$$$$$$$$$
	Private Async Sub XtraScrollableControl1_DragDrop(sender As Object, e As DragEventArgs) Handles XtraScrollableControl1.DragDrop

		Try

			If e.Data.GetDataPresent(DataFormats.FileDrop) Then

				Dim FileCount As Integer = 0
				Dim pList() As String

				' number of file controls already loaded before this drop
				FileCount = mVolumeControls.Count()

				pList = e.Data.GetData(DataFormats.FileDrop)

				' Try deepscan here...
				If pList.Count > 0 Then

					' Each dropped folder that yields files is replaced by those files; other paths are kept.
					pList = Await GetFilesIfDraggedObjectsAreFoldersAsync(pList, mSupportedFileMediaTypesForProcessing)

				End If

				For ii = 0 To pList.Count() - 1

					Dim infoReader As System.IO.FileInfo

					infoReader = New System.IO.FileInfo(pList(ii))

					' The extension is lowercased before the lookup, so the set must hold
					' lowercase entries that include the dot.
					If infoReader.Extension <> "" AndAlso mSupportedFileMediaTypesForProcessing.Contains(infoReader.Extension.ToLower) = True Then

						Application.DoEvents()

						Dim newCtrl As uctrlChannelVolumes = AddNewFileVolumeControl()

						newCtrl.FileName = infoReader.FullName

						' A disparity of zero or less is stored as 0.
						If spinFRDisparity.Value > 0 Then newCtrl.CheckDifference = spinFRDisparity.Value Else newCtrl.CheckDifference = 0

					End If
				Next

				' Add all file controls to control window....
				LayoutControls()

				'###
				With ProgressBarControl1
					.Properties.Minimum = 0
					.Properties.Maximum = mVolumeControls.Count
					.EditValue = 0
					.Visible = True
				End With

				' Restrict number of channel processes depending on user machine...
				Dim coreCount% = Environment.ProcessorCount
				Dim maxProcesses% = 2
				If coreCount >= 4 Then
					maxProcesses = 4
				End If
				If coreCount >= 6 Then
					maxProcesses = 6
				End If
				If coreCount >= 8 Then
					maxProcesses = 8
				End If
				If coreCount >= 16 Then
					maxProcesses = 12
				End If

				'#######
				Dim controlNumber As Integer = 1 ' Position (from 1) of the control in mVolumeControls
				Dim ListOfTasks As New List(Of Task)

				Dim throttler As New SemaphoreSlim(maxProcesses)

				For Each vChan In Me.mVolumeControls

					'control the number of triggered processes (only the newly added file controls are processed)
					If controlNumber > FileCount Then
						Await throttler.WaitAsync()

						ListOfTasks.Add(Task.Run(Async Sub()
													 Try

														 Dim success = Await vChan.GetAudioFileStats()

														 ' Invoke on UI thread to safely update the progress bar.
														 ProgressBarControl1.BeginInvokeSafe(
												   Sub()
													   ProgressBarControl1.Increment(1)
												   End Sub)
													 Finally
														 throttler.Release() ' Release the semaphore slot.
													 End Try
												 End Sub))

					End If


					controlNumber = controlNumber + 1

				Next


				' Wait for all tasks to complete.
				Await Task.WhenAll(ListOfTasks)

				' Adjust the UI after processing is complete.
				Me.ProgressBarControl1.Visible = False

				Dim bSuccess As Boolean = Await CalculateDRforAllfiles()

				EnableDisableControls()

				'######################################
			End If

		Catch ex As Exception

		End Try

	End Sub

End Class
