' Flags front/rear loudness imbalance, feeds player progress to a time label, and applies an
' ffmpeg limiter that rewrites an audio file in place through a temporary copy. It also resets and
' highlights channel borders, kills leftover player processes when the control's handle is
' destroyed, and checks gain and output-folder settings before awaiting ApplyGainToFile. Progress
' updates arrive from the player's FileProgress event and reach the UI through BeginInvokeSafe.
' The limiter writes a "-temp" file first and swaps it over the original only when ffmpeg exits
' with code 0.
Imports System.IO
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports FlacLibSharp
Partial Public Class uctrlChannelVolumes
	Inherits DevExpress.XtraEditors.XtraUserControl

#Region "Members"

#End Region

#Region "Methods"
	''' <summary>
	''' Channel 1 is paired with the first rear channel and channel 2 with the second. The 8-channel
	''' layout also pairs 1 with 7 and 2 with 8. Only the rear label is recoloured. A zero
	''' difference skips the check and leaves colours as they are. For example, RMS -20 against
	''' -23.5 with a difference of 3 gives 3.5 &gt; 3, so the label turns red.
	''' </summary>
	Public Sub CheckRearBalance(pDifference As Decimal)
		If pDifference = 0 Then Exit Sub

		Select Case _NoOfChannels
			Case 4
				If Math.Abs(UctrlChannelVolume1.RMS - UctrlChannelVolume3.RMS) > pDifference Then
					UctrlChannelVolume3.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume3.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume2.RMS - UctrlChannelVolume4.RMS) > pDifference Then
					UctrlChannelVolume4.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume4.lblRMS.ForeColor = gSkinColorText
				End If
			Case 5
				If Math.Abs(UctrlChannelVolume1.RMS - UctrlChannelVolume4.RMS) > pDifference Then
					UctrlChannelVolume4.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume4.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume2.RMS - UctrlChannelVolume5.RMS) > pDifference Then
					UctrlChannelVolume5.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume5.lblRMS.ForeColor = gSkinColorText
				End If
			Case 6
				If Math.Abs(UctrlChannelVolume1.RMS - UctrlChannelVolume5.RMS) > pDifference Then
					UctrlChannelVolume5.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume5.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume2.RMS - UctrlChannelVolume6.RMS) > pDifference Then
					UctrlChannelVolume6.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume6.lblRMS.ForeColor = gSkinColorText
				End If
			Case 8
				If Math.Abs(UctrlChannelVolume1.RMS - UctrlChannelVolume5.RMS) > pDifference Then
					UctrlChannelVolume5.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume5.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume2.RMS - UctrlChannelVolume6.RMS) > pDifference Then
					UctrlChannelVolume6.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume6.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume1.RMS - UctrlChannelVolume7.RMS) > pDifference Then
					UctrlChannelVolume7.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume7.lblRMS.ForeColor = gSkinColorText
				End If
				If Math.Abs(UctrlChannelVolume2.RMS - UctrlChannelVolume8.RMS) > pDifference Then
					UctrlChannelVolume8.lblRMS.ForeColor = Color.Red
				Else
					UctrlChannelVolume8.lblRMS.ForeColor = gSkinColorText
				End If
		End Select
		Me.Invalidate()
	End Sub

	''' <summary>
	''' The position is stored on every event, but the label only changes on every third one: the
	''' counter reaches 3, resets to 0, and updates. UI errors are swallowed.
	''' </summary>
	Private Sub _ChannelPlayer_FileProgress(pTime As String) Handles _ChannelPlayer.FileProgress
		_LastChannelPlayerPos = pTime
		_ProgressCount += 1
		If _ProgressCount > 2 Then
			_ProgressCount = 0
			Try
				lblPlayTime.BeginInvokeSafe(Sub() lblPlayTime.Text = pTime)
			Catch ex As Exception

			End Try
		End If
	End Sub

	''' <summary>
	''' For example, 3725 seconds is 1h 2m 5s, so it prints "62:05". 125 seconds prints "2:05"
	''' because the minutes are not padded. Any exception returns "00".
	''' </summary>
	Private Function ConvertSecondstoFormattedString(pSeconds As Integer) As String
		Dim lOutputString As String
		Try
			Dim lTimespan As TimeSpan = TimeSpan.FromSeconds(pSeconds)
			If lTimespan.Hours > 0 Then
				lOutputString = (lTimespan.Hours * 60 + lTimespan.Minutes).ToString.PadLeft(2, "0"c) + ":" + lTimespan.Seconds.ToString.PadLeft(2, "0"c)
			Else
				lOutputString = lTimespan.Minutes.ToString + ":" + lTimespan.Seconds.ToString.PadLeft(2, "0"c)
			End If
		Catch ex As Exception
			lOutputString = "00"
		End Try
		Return lOutputString
	End Function

	''' <summary>
	''' This is a Showing handler for XtraMessageBox that relabels Yes as the remixed choice and No
	''' as the original.
	''' </summary>
	Private Sub PlayArgs_Showing(sender As Object, e As XtraMessageShowingArgs)
		e.Buttons(System.Windows.Forms.DialogResult.Yes).Text = "Play Remixed"
		e.Buttons(System.Windows.Forms.DialogResult.No).Text = "Play Original"
	End Sub
	Private Sub PlotArgs_Showing(sender As Object, e As XtraMessageShowingArgs)
		e.Buttons(System.Windows.Forms.DialogResult.Yes).Text = "View Remixed"
		e.Buttons(System.Windows.Forms.DialogResult.No).Text = "View Original"
	End Sub
	''' <summary>
	''' Zeros are dropped before taking Min, so {0, -3.2, -1.5} gives -3.2. If the list is empty or
	''' all zeros, Min throws and the catch returns 0.
	''' </summary>
	Private Function GetMinValue(pList As List(Of Decimal)) As Decimal
		Dim lReturnList As New List(Of Decimal)
		Try
			For Each lDec As Decimal In pList
				If lDec = 0 Then Continue For
				lReturnList.Add(lDec)
			Next
			Return lReturnList.Min
		Catch ex As Exception
			Return 0
		End Try
	End Function
	''' <summary>
	''' Zeros are excluded from the mean, so {0, -2, -4} gives -3. An empty result throws in Average
	''' and returns 0.
	''' </summary>
	Private Function GetAverageValue(pList As List(Of Decimal)) As Decimal
		Dim lReturnList As New List(Of Decimal)
		Try
			For Each lDec As Decimal In pList
				If lDec = 0 Then Continue For
				lReturnList.Add(lDec)
			Next
			Return lReturnList.Average
		Catch ex As Exception
			Return 0
		End Try
	End Function
	''' <summary>
	''' The limit text has commas replaced by dots, so the ffmpeg filter gets a dot decimal whatever
	''' the culture. The temp name adds "-temp" before the extension, so "song.flac" becomes
	''' "song-temp.flac" in the same folder.
	''' </summary>
	Private Sub RunFFmpegAndSaveLimiterCompressor(pFileName As String, pLimit As Decimal, pTarget As Decimal)
		Dim lLimitString As String = pLimit.ToString
		lLimitString = lLimitString.Replace(",", ".").Trim

		Dim lInfo As FileInfo = New FileInfo(pFileName)
		Dim lTempFileName As String = lInfo.Name.Replace(lInfo.Extension, "") + "-temp" + lInfo.Extension
		Dim lFullTempFileName As String = Path.Combine(lInfo.Directory.FullName, lTempFileName)
		Try
			If File.Exists(lFullTempFileName) Then File.Delete(lFullTempFileName)
		Catch ex As Exception
			XtraMessageBox.Show("Error deleting temporary file: " & lFullTempFileName & vbCrLf & ex.Message, "Error",
								MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End Try

		' The compand curve begins at -80/-80 (unchanged). Attack is 0 and decay is 0.4 seconds.
		Dim lArguments = "-i " & Chr(34) & pFileName & Chr(34) & " -filter_complex " & Chr(34) & "compand=attacks=0:decays=0.4:points=-80/-80"

		'Set the start of the limiter curve
		Dim lStartPoint As Decimal = Math.Round(pLimit - 3.5, 0, MidpointRounding.AwayFromZero)
		' For example, a limit of -1 gives a start of round(-4.5) = -5, which keeps -12/-12. A
		' limit of -10 gives -13.5, which rounds to -14 and is used directly.
		If lStartPoint < -12 Then
			lArguments += ("|" & lStartPoint & "/" & lStartPoint)
		Else
			lArguments += ("|-12/-12")
		End If

		' The cases are tested in order, so -5 takes the -3 knee, -7 to -9 take the -6 knee, and
		' anything lower goes straight to the limit. The final 0/limit point clamps all louder
		' input to the limit. For example, a limit of -1 yields |-12/-12|-3/-3|-1/-1|0/-1.
		Select Case lStartPoint
			Case >= -6
				lArguments += ("|-3/-3|" & lLimitString & "/" & lLimitString & "|0/" & lLimitString & Chr(34))
			Case >= -9
				lArguments += ("|-6/-6|" & lLimitString & "/" & lLimitString & "|0/" & lLimitString & Chr(34))
			Case Else
				lArguments += ("|" & lLimitString & "/" & lLimitString & "|0/" & lLimitString & Chr(34))
		End Select

		' 24-bit WAV input is written explicitly as 24-bit PCM. Otherwise ffmpeg picks its codec
		' from the extension.
		If lInfo.Extension.ToLower = ".wav" And _BitDepth = 24 Then
			lArguments += " -c:a pcm_s24le " & Chr(34) & lFullTempFileName & Chr(34)
		Else
			lArguments += " " & Chr(34) & lFullTempFileName & Chr(34)
		End If

		Dim lExitOk As Boolean = False
		Try
			Using p As New Process

				p.StartInfo.CreateNoWindow = True
				p.StartInfo.UseShellExecute = False
				p.StartInfo.RedirectStandardOutput = True
				p.StartInfo.RedirectStandardError = True

				p.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
				p.StartInfo.Arguments = lArguments
				' Both redirected streams are read asynchronously so a full pipe cannot stall
				' ffmpeg before WaitForExit returns.
				p.Start()
				p.BeginOutputReadLine()
				p.BeginErrorReadLine()
				p.WaitForExit()
				lExitOk = (p.ExitCode = 0)
			End Using
		Catch ex As Exception
			XtraMessageBox.Show("Error running external program:  " & "ffmpeg.exe " & ex.Message, "Error",
								MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
		Try
			' File.Move does not overwrite, so the original is deleted first. This only happens
			' after a zero exit code and a confirmed temp file.
			If lExitOk AndAlso File.Exists(lFullTempFileName) Then
				If File.Exists(pFileName) Then
					File.Delete(pFileName)
				End If
				File.Move(lFullTempFileName, pFileName)
			Else
				XtraMessageBox.Show("Error Limiter/Compressor file not created: " & lFullTempFileName, "Error",
								MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If
		Catch ex As Exception
			XtraMessageBox.Show("Error deleting or moving temporary file: " & lFullTempFileName & vbCrLf & ex.Message, "Error",
								MessageBoxButtons.OK, MessageBoxIcon.Error)
			Exit Sub
		End Try

	End Sub

	Private Sub _ChannelPlayer_PlayStopped() Handles _ChannelPlayer.PlayStopped

	End Sub

	''' <summary>
	''' Clearing the field stops its events from reaching this control. Each matching process is
	''' killed separately, so one failure does not stop the rest.
	''' </summary>
	Private Sub uctrlChannelVolumes_HandleDestroyed(sender As Object, e As EventArgs) Handles Me.HandleDestroyed
		_ChannelPlayer = Nothing
		Try
			For Each lProcess As Process In Process.GetProcessesByName(gLastChannelPlayProcessName)
				Try
					lProcess.Kill()
					lProcess.WaitForExit()
				Catch exKill As Exception
				End Try
			Next
		Catch ex As Exception

		End Try
	End Sub

	Public Sub ResetHighlightedBorders()
		Try
			For lIndex As Integer = 0 To _ChannelControls.Count - 1
				_ChannelControls(lIndex).GroupControl1.Appearance.BorderColor = _ChannelDefaultBorderColor
			Next
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Channel numbers are 1-based and map to index lChannelNo - 1.
	''' </summary>
	Private Sub HighLightPlayingChannelBorders(pChannelsPlaying As List(Of Integer))
		For Each lChannelNo As Integer In pChannelsPlaying
			_ChannelControls(lChannelNo - 1).GroupControl1.Appearance.BorderColor = Color.Salmon
		Next
	End Sub

	''' <summary>
	''' The checks run in order: gain values, then the edit permission, then the backup location. An
	''' empty string and "#REMIXED#" pass through unchanged as markers, and any other value must be
	''' an existing directory.
	''' </summary>
	Private Async Sub uctrlChannelPlayer1_Apply_Click() Handles uctrlChannelPlayer1.Apply_Click
		If Not ValidateGain() Then
			XtraMessageBox.Show("No Gain values entered. You must enter at least one none 0 value", "Warning",
								MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Exit Sub
		End If
		If Not _EditGainAllowed Then Exit Sub

		Select Case gVolumeBackupLocation
			Case ""
				_BackUpParentFolder = ""
			Case "#REMIXED#"
				_BackUpParentFolder = "#REMIXED#"
			Case Else
				If Directory.Exists(gVolumeBackupLocation) Then
					_BackUpParentFolder = gVolumeBackupLocation
				Else
					XtraMessageBox.Show("User Defined Output Folder does not exist: " & gVolumeBackupLocation, "Warning",
										MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Exit Sub
				End If
		End Select

		Await ApplyGainToFile(_BackUpParentFolder)
	End Sub
#End Region

End Class
