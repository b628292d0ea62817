Imports System.IO
Imports DevExpress.XtraEditors

Public Class clsChannelPlayer

#Region "*** Declarations and Properties ***"
	''' <summary>
	''' Quoted so a base directory containing spaces stays one token in the batch command.
	''' </summary>
	Private _ProgramToPlay As String = """" & Path.Combine(AppContext.BaseDirectory, "ffplay.exe") & """"

	Private _FFmpeg As String = """" & Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe") & """"
	Private _TemPlayBatFile As String = ""

	Private _FileNeedsPCMConversionToPlay As Boolean = False
	Private _BitDepth As String = ""

	Public Event FileProgress(ByVal pTime As String)
	Public Event PlayStopped()

	''' <summary>
	''' Declared without a type, so calls on it are late-bound.
	''' </summary>
	Private _ChannelsPlaying = New List(Of Integer)
	Private _AllChannelsPlaying = New List(Of Integer)

	Private _ChannelLayoutName As String = ""
	Private _ChannelLayoutToUseInOutput As String = ""
	Private _NoOfChannels As Integer

	Public ReadOnly Property ChannelsPlaying() As List(Of Integer)
		Get
			Return _ChannelsPlaying
		End Get
	End Property
	Public WriteOnly Property NoOfChannels() As Integer
		Set(ByVal value As Integer)
			_NoOfChannels = value
		End Set
	End Property

#End Region

	Public Sub PlayerStopped()
		RaiseEvent PlayStopped()
		RemoveHandler gPlayer.FileProgress, AddressOf PlayerProgressed
		RemoveHandler gPlayer.PlayStopped, AddressOf PlayerStopped
	End Sub
	Public Sub PlayerProgressed(ByVal pTime As String)
		RaiseEvent FileProgress(pTime)
	End Sub

	''' <summary>
	''' If folder creation fails, _TemPlayBatFile stays empty and every later CreateBatchFile call
	''' returns False.
	''' </summary>
	Public Sub New(ByVal pNoOfChannels As Integer)
		Try
			_NoOfChannels = pNoOfChannels
			'Set the bat file to use
			Dim sFileName = Path.Combine(FileIO.SpecialDirectories.Temp, "MMH")
			' Determine whether the directory exists.
			If Not Directory.Exists(sFileName) Then Directory.CreateDirectory(sFileName)
			_TemPlayBatFile = Path.Combine(sFileName, "Play.bat")
		Catch ex As Exception
			XtraMessageBox.Show("Error in Creating temp folder")
		End Try
	End Sub

	''' <summary>
	''' Only the first audio stream is inspected. The flag is only ever set to True, and this runs
	''' only while _BitDepth is empty, so results persist for the life of the instance.
	''' </summary>
	Private Sub CheckFileInfo(ByVal pFileName As String)
		'******************************************************
		'this section checks for atmos/truehd file and sets a value for later processing in function below
		'******************************************************
		Dim MyStreams As List(Of clsAudioStream) = GetMediaAudioStreamInfo(pFileName)
		If MyStreams IsNot Nothing AndAlso MyStreams.Count > 0 Then
			_BitDepth = MyStreams(0).BitDepth
			Dim strFirstStreamInfo = MyStreams(0).StreamInfo
			If strFirstStreamInfo.Contains("Atmos") And strFirstStreamInfo.Contains("TrueHD") Then
				_FileNeedsPCMConversionToPlay = True
			ElseIf strFirstStreamInfo.Contains("TrueHD") Then
				_FileNeedsPCMConversionToPlay = True
			End If
		End If
	End Sub

	Private Function ConvertSecondstoFormattedString(ByVal pSeconds As Integer) As String
		Dim rtnTime As String
		Try
			'Create TimeSpan object
			Dim t As TimeSpan = TimeSpan.FromSeconds(pSeconds)

			' process first if minutes > 60
			Dim intHours = CInt(Math.Floor(t.TotalHours))
			If intHours > 0 Then
				' Hours, including whole days, get their own field. For example,
				' 3725 s gives "01:02:05.000" and 125 s gives "02:05.000". Milliseconds are always
				' 000 because the input is whole seconds.
				rtnTime = intHours.ToString.PadLeft(2, "0"c) & ":" & t.Minutes.ToString.PadLeft(2, "0"c) & ":" & t.Seconds.ToString.PadLeft(2, "0"c) & "." & t.Milliseconds.ToString.PadLeft(3, "0"c)
			Else
				rtnTime = t.Minutes.ToString.PadLeft(2, "0"c) & ":" & t.Seconds.ToString.PadLeft(2, "0"c) & "." & t.Milliseconds.ToString.PadLeft(3, "0"c)
			End If
		Catch ex As Exception
			rtnTime = "00:00:00"
		End Try
		Return rtnTime
	End Function

	Private Sub GetChannelLayoutInfoToUse(ByVal pNoOfChannelsInFile As Integer)
		Select Case pNoOfChannelsInFile
			Case 1
				_ChannelLayoutName = "mono"
			Case 2
				_ChannelLayoutName = "stereo"
			Case 3 '3.0
				_ChannelLayoutName = "3.0"
				' For 3 to 5 channels the output is padded to 5.1(side) so the pan maps can target
				' side slots c4/c5. Other counts leave this empty, and it is later copied from the
				' input layout.
				_ChannelLayoutToUseInOutput = "5.1(side)"
			Case 4 'quad(side)
				_ChannelLayoutName = "quad(side)"
				_ChannelLayoutToUseInOutput = "5.1(side)"
			Case 5 '5.0
				_ChannelLayoutName = "5.0(side)"
				_ChannelLayoutToUseInOutput = "5.1(side)"
			Case 6
				_ChannelLayoutName = "5.1(side)"
			Case 7 '7.0
				_ChannelLayoutName = "7.0"
			Case 8 '7.1
				_ChannelLayoutName = "7.1"
			Case 10
				_ChannelLayoutName = "5.1.4"
			Case 12 '11.1
				_ChannelLayoutName = "7.1.4"
			Case 16 'Atmos 7.1.4 hd 
				_ChannelLayoutName = "7.1+TFL+TFR+TBL+TBR"
			Case 24 '22.2
				_ChannelLayoutName = "22.2"
			Case Else
		End Select
	End Sub

	Private Function CreateBatchFile(ByVal pCommandLine As String) As Boolean
		Try
			' Deleting first makes AppendText start an empty file rather than extending the
			' previous command.
			If File.Exists(_TemPlayBatFile) Then File.Delete(_TemPlayBatFile)

			'Create new using statement.
			Using sw As StreamWriter = System.IO.File.AppendText(_TemPlayBatFile)
				' File Output
				If File.Exists(_TemPlayBatFile) Then
					' Batch files expand %, so each % is doubled to keep file names containing %
					' intact when cmd runs the pipeline.
					sw.Write(pCommandLine.Replace("%", "%%"))
				End If
				sw.Close()
			End Using
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Creates a player if none exists so a stop request always has a target. It always returns -1.
	''' </summary>
	Public Async Function StopPlayer() As Task(Of Integer)
		If gPlayer Is Nothing Then gPlayer = New clsFfplayPlayer
		Await gPlayer.StopPlayer
		Return -1
	End Function

	Public Async Function PlayFilesChannel(ByVal pFileName As String, ByVal ChannelNo As Integer, Optional pStartTime As String = "") As Task(Of Integer)
		Dim myCommandLine As String
		Dim II As String = "" ' to store the i and ii extra commands when playing truehd atmos
		_ChannelsPlaying.clear
		' Channel 1 is always marked, whatever ChannelNo is.
		_ChannelsPlaying.add(1)			'so playing bar will show on channel 1 or maybe ChannelNo
		'******************************************************
		'this section checks for atmos/truehd file and sets a value for later processing in function below
		'******************************************************
		If _BitDepth = "" Then CheckFileInfo(pFileName)

		'************************************************************
		' if no channel layout is Set then fill the setting try and match the no of channels to the channel layout
		'************************************************************
		If _ChannelLayoutName = "" Then GetChannelLayoutInfoToUse(_NoOfChannels)
		Dim ChannelOutputMap As String
		If gChannelPlayerRouteMono Then
			' Keeps the chosen channel in its own position in the file's layout and silences the
			' rest. The other branch downmixes it to mono instead.
			ChannelOutputMap = "c" & (ChannelNo - 1).ToString & "=c" & (ChannelNo - 1).ToString 'ffmpeg documentation confusing. outputs are middle or left else goes back and forth every channel for some reason
			myCommandLine = "-i """ & pFileName & """ -af ""pan=" & _ChannelLayoutName & "|" & ChannelOutputMap & """ -stats -nodisp"
		Else
			' ChannelNo is 1-based and pan channels are 0-based. Arithmetic binds tighter than &,
			' so ChannelNo 3 gives "c2".
			myCommandLine = "-i """ & pFileName & """ -af ""pan=mono|c0=c" & ChannelNo - 1 & """ -stats -nodisp"
		End If

		' The earlier command line is discarded. ffmpeg decodes to WAV on stdout ("-"), ffplay
		' reads stdin ("-"), and the pan filter in II moves to the ffplay side. Here the pan is
		' always a mono downmix, whatever gChannelPlayerRouteMono says.
		If _FileNeedsPCMConversionToPlay Then
			myCommandLine = "-i """ & pFileName & """ -acodec pcm_s24le -f wav"
			II = "-af ""pan=mono|c0=c" & ChannelNo - 1 & """ -stats -nodisp"
			' Only a depth of exactly "16" selects 16-bit. Any other value, including empty,
			' decodes to 24-bit.
			If _BitDepth = "16" Then
				myCommandLine = myCommandLine.Replace("pcm_s24le", "pcm_s16le")
			End If
		End If
		'*************************** allow for playing only part of the audio file
		If pStartTime <> "" And pStartTime <> "0" Then
			' Only ffmpeg's "-i " is matched, so -ss lands before the input and seeks there.
			' pStartTime must be numeric seconds, or CInt throws.
			myCommandLine = myCommandLine.Replace("-i ", "-ss " & ConvertSecondstoFormattedString(CInt(pStartTime)) & " -i ")
		End If

		' Generate the application object.
		If gPlayer Is Nothing Then gPlayer = New clsFfplayPlayer
		If _FileNeedsPCMConversionToPlay Then
			If CreateBatchFile(_FFmpeg & " " & myCommandLine & " - | " & _ProgramToPlay & " - " & II) Then
				gPlayer.Play(_TemPlayBatFile)

				' Handlers are attached after Play, so events raised in this window are not
				' forwarded. Only PlayerStopped removes them.
				Await Task.Delay(50)
				AddHandler gPlayer.FileProgress, AddressOf PlayerProgressed
				AddHandler gPlayer.PlayStopped, AddressOf PlayerStopped
			Else
				XtraMessageBox.Show("Error in CreateBatchFile: " & _TemPlayBatFile)
			End If
		Else 'if FileNeedsConversion=false
			gPlayer.Play(myCommandLine)

			Await Task.Delay(50)
			AddHandler gPlayer.FileProgress, AddressOf PlayerProgressed
			AddHandler gPlayer.PlayStopped, AddressOf PlayerStopped

		End If
		Return -1
	End Function

	Public Async Function PlaySelectedChannels(ByVal pFileName As String, Optional ByVal pChannels As String = "", Optional pStartTime As String = "") As Task(Of Boolean)
		Dim myCommandLine As String
		Dim II As String = "" ' to store the i and ii extra commands when playing truehd atmos
		Dim myChannels As String = ""

		' Built once from the channel count at the time. A later NoOfChannels change does not
		' rebuild it.
		If _AllChannelsPlaying.count = 0 Then 'have not played a Channel/All yet so need List of all channels
			For i As Integer = 1 To _NoOfChannels
				_AllChannelsPlaying.add(i)
			Next
		End If
		_ChannelsPlaying.clear()

		Select Case pChannels
			Case "All", ""
				' Copied so the later clear and add calls on _ChannelsPlaying never alter the
				' all-channels list.
				_ChannelsPlaying = New List(Of Integer)(CType(_AllChannelsPlaying, List(Of Integer)))
				Select Case _NoOfChannels
					Case 4
						' Quad(side) is FL FR SL SR. Its sides at c2/c3 go to c4/c5, the side
						' slots of the padded 5.1(side) output. For five channels, c3/c4 skip the
						' output's LFE slot c3.
						myChannels = "c0=c0|c1=c1|c4=c2|c5=c3"
					Case 5
						myChannels = "c0=c0|c1=c1|c2=c2|c4=c3|c5=c4"
				End Select
			Case "FrontsStereo"
				myChannels = "c0=c0|c1=c1"
				_ChannelsPlaying.add(1)
				_ChannelsPlaying.add(2)
			Case "AllFronts"
				If _NoOfChannels = 4 Then ' for quad sound only
					myChannels = "c0=c0|c1=c1"
					_ChannelsPlaying.add(1)
					_ChannelsPlaying.add(2)
				Else
					myChannels = "c0=c0|c1=c1|c2=c2"
					_ChannelsPlaying.add(1)
					_ChannelsPlaying.add(2)
					_ChannelsPlaying.add(3)
				End If
			Case "RearsOnly"
				If _NoOfChannels = 4 Then ' for quad sound only
					myChannels = "c4=c2|c5=c3"
					_ChannelsPlaying.add(3)
					_ChannelsPlaying.add(4)
				ElseIf _NoOfChannels = 5 Then ' for five channel sound only
					myChannels = "c4=c3|c5=c4"
					_ChannelsPlaying.add(4)
					_ChannelsPlaying.add(5)
				Else
					' Seven channels match no case here, so myChannels stays empty, the whole file
					' plays and no channel is marked.
					If _NoOfChannels = 6 Or _NoOfChannels > 7 Then
						myChannels = "c4=c4|c5=c5"
						_ChannelsPlaying.add(5)
						_ChannelsPlaying.add(6)
					End If
				End If
			Case "SidesOnly"
				If _NoOfChannels = 4 Then ' for quad sound only
					myChannels = "c4=c2|c5=c3"
					_ChannelsPlaying.add(3)
					_ChannelsPlaying.add(4)
				ElseIf _NoOfChannels = 5 Then ' for five channel sound only
					myChannels = "c4=c3|c5=c4"
					_ChannelsPlaying.add(4)
					_ChannelsPlaying.add(5)
				ElseIf _NoOfChannels = 6 Then
					myChannels = "c4=c4|c5=c5"
					_ChannelsPlaying.add(5)
					_ChannelsPlaying.add(6)
				ElseIf _NoOfChannels > 7 Then ' for side sound only
					myChannels = "c6=c6|c7=c7"
					_ChannelsPlaying.add(7)
					_ChannelsPlaying.add(8)
				End If
		End Select


		'******************************************************
		'this section checks for atmos/truehd file and sets a value for later processing in function below
		'******************************************************
		If _BitDepth = "" Then CheckFileInfo(pFileName)

		'************************************************************
		' if no channel layout is Set then fill the setting try and match the no of channels to the channel layout
		'************************************************************
		If _ChannelLayoutName = "" Then GetChannelLayoutInfoToUse(_NoOfChannels)
		'if no channel layout to use for output then copy the channel layout of the input file 
		If _ChannelLayoutToUseInOutput = "" Then _ChannelLayoutToUseInOutput = _ChannelLayoutName 'for DTS quad, plays channels in wrong positions

		' With no channel map, no pan filter is added and every channel plays as in the file.
		If myChannels = "" Then
			myCommandLine = "-i """ & pFileName & """ -stats -nodisp"
		Else
			Dim myPanLayoutToUse As String = String.Format("pan={0}|{1}", _ChannelLayoutToUseInOutput, myChannels)
			myCommandLine = "-i """ & pFileName & """ -af """ & myPanLayoutToUse & """ -stats -nodisp"
		End If

		If _FileNeedsPCMConversionToPlay Then
			myCommandLine = "-i """ & pFileName & """ -acodec pcm_s24le -f wav"
			Dim myPanLayoutToUse As String = String.Format("pan={0}|{1}", _ChannelLayoutToUseInOutput, myChannels)
			If _BitDepth = "16" Then
				myCommandLine = myCommandLine.Replace("pcm_s24le", "pcm_s16le")
			End If
			If myChannels = "" Then
				II = " -stats -nodisp"
			Else
				II = "-af """ & myPanLayoutToUse & """ -stats -nodisp"
			End If
		End If
		'*************************** allow for playing only part of the audio file
		If pStartTime <> "" And pStartTime <> "0" And pStartTime <> "All" Then
			myCommandLine = myCommandLine.Replace("-i ", "-ss " & ConvertSecondstoFormattedString(CInt(pStartTime)) & " -i ")
		End If

		' Generate the application object.
		If gPlayer Is Nothing Then gPlayer = New clsFfplayPlayer
		If _FileNeedsPCMConversionToPlay Then
			If CreateBatchFile(_FFmpeg & " " & myCommandLine & " - | " & _ProgramToPlay & " - " & II) Then
				gPlayer.Play(_TemPlayBatFile)
				Await Task.Delay(50)
				AddHandler gPlayer.FileProgress, AddressOf PlayerProgressed
				AddHandler gPlayer.PlayStopped, AddressOf PlayerStopped

			Else
				XtraMessageBox.Show("Error in CreateBatchFile: " & _TemPlayBatFile)
			End If
		Else 'if FileNeedsConversion=false
			gPlayer.Play(myCommandLine)
			Await Task.Delay(50)
			AddHandler gPlayer.FileProgress, AddressOf PlayerProgressed
			AddHandler gPlayer.PlayStopped, AddressOf PlayerStopped

		End If
		Return True

	End Function

End Class
