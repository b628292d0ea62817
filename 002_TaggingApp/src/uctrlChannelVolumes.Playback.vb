' Starts and stops multichannel playback of the current file from the channel volume controls,
' through a clsChannelPlayer that is created on first use. The enabled state of the player's stop
' button acts as the shared is-playing flag. A double-click or output change resumes from
' _LastChannelPlayerPos only while that button is enabled, and Stop disables it and resets the
' position. Each play request starts the player on a background task that is not awaited. A short
' fixed delay follows before ChannelPlayStarted is raised and the channel border highlights are
' redrawn.
#Region "Imports"

Option Explicit On

Imports System.IO
Imports TaggingApp.Shared


Imports Microsoft.EntityFrameworkCore
Imports Hqub.MusicBrainz.API
Imports Hqub.MusicBrainz.API.Entities



#End Region

Partial Public Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Signatures for the events this control raises to report that playback has started and to
    ''' drive a progress bar.
    ''' </summary>
    Public Delegate Sub ChannelPlayStartedEventHandler(ByVal pFileName As String)
    Public Delegate Sub ShowMarqueProgressBarEventHandler(ByVal pValue As Boolean, ByVal pText As String)
    Public Delegate Sub UpdateProgressBarEventHandler(ByVal pValue As Integer)


    Private Async Sub ChannelVolume_ChannelDoubleClick(ChannelNo As Integer, pChannelControl As uctrlChannelVolume)


        If _ChannelPlayer Is Nothing Then _ChannelPlayer = New clsChannelPlayer(_NoOfChannels)


        'If Playing do Stop inside _ChannelPlayer.PlayFilesChannel() and then start playing new file

        If uctrlChannelPlayer1.btnStop.Enabled = False Then


            ResetHighlightedBorders()

            ' An empty position plays from the beginning, and the task is not awaited, so the 50
            ' ms delay below is the only wait before the UI treats playback as started.
            Task.Run(Sub() _ChannelPlayer.PlayFilesChannel(_FileNameToPlay, ChannelNo, "").ConfigureAwait(False))

            Await Task.Delay(50)

            RaiseEvent ChannelPlayStarted(_FileName)

            uctrlChannelPlayer1.btnStop.Enabled = True

            pChannelControl.GroupControl1.Appearance.BorderColor = Color.Salmon

            pChannelControl.GroupControl1.Appearance.Options.UseBorderColor = True

        Else

            ' Playback is already running, so the chosen channel picks up at the player's last
            ' reported position rather than restarting, or at zero if no position has been
            ' recorded.
            _LastDoubleClickPlayerPos = _LastChannelPlayerPos
            'If no last play player is set it to beginning 

            Dim PlayerPos As String = _LastDoubleClickPlayerPos

            If PlayerPos = "" Then PlayerPos = "0"



            Task.Run(Sub() _ChannelPlayer.PlayFilesChannel(_FileNameToPlay, ChannelNo, PlayerPos).ConfigureAwait(False))

            ResetHighlightedBorders()


            Await Task.Delay(100)

            _NowPlayingSingleChannel = True

            RaiseEvent ChannelPlayStarted(_FileName)
            uctrlChannelPlayer1.btnStop.Enabled = True
            _NowPlayingSingleChannel = True

            pChannelControl.GroupControl1.Appearance.BorderColor = Color.Salmon

            pChannelControl.GroupControl1.Appearance.Options.UseBorderColor = True


        End If

    End Sub





    Private Async Sub uctrlChannelPlayer1_Play_Click() Handles uctrlChannelPlayer1.Play_Click

        If _ChannelPlayer Is Nothing Then _ChannelPlayer = New clsChannelPlayer(_NoOfChannels)

        ' Plays the channels chosen in the selector (all of them until one is chosen) from the start.
        Task.Run(Sub() _ChannelPlayer.PlaySelectedChannels(_FileNameToPlay, _ChannelsToPlay, "").ConfigureAwait(False))
        _NowPlayingSingleChannel = False

        Await Task.Delay(50)

        ResetHighlightedBorders()
        RaiseEvent ChannelPlayStarted(_FileName)
        uctrlChannelPlayer1.btnStop.Enabled = True

        ' Highlighting waits a further 200 ms so that ChannelsPlaying reflects the channels the
        ' background play call has opened.
        Await Task.Delay(200)

        HighLightPlayingChannelBorders(_ChannelPlayer.ChannelsPlaying)

    End Sub

    Private Async Sub uctrlChannelPlayer1_Stop_Click() Handles uctrlChannelPlayer1.Stop_Click


        ' Any failure while stopping is ignored, so the reset below still returns the position to
        ' zero and disables the stop button.
        Try
            Await _ChannelPlayer.StopPlayer()
            lblPlayTime.Text = ""
        Catch e As Exception
        End Try

        _LastChannelPlayerPos = "0"
        _NowPlayingSingleChannel = False
        uctrlChannelPlayer1.btnStop.Enabled = False
        ResetHighlightedBorders()


    End Sub


#Region "Stop and Start With Delay"

    Private Async Sub uctrlChannelPlayer1_Channel_Output_Changed(ChannelToPlay As String) Handles uctrlChannelPlayer1.Channel_Output_Changed

        'This has some delays and seems to be working OK

        If _IsSettingUp Then Exit Sub

        ' Maps the selector's display text to the key passed to PlaySelectedChannels, so "Rears
        ' Only" becomes "RearsOnly", and any unrecognised text plays all channels.
        Select Case ChannelToPlay
            Case "All Fronts"
                _ChannelsToPlay = "AllFronts"
            Case "Front Stereo"
                _ChannelsToPlay = "FrontsStereo"
            Case "Sides Only"
                _ChannelsToPlay = "SidesOnly"
            Case "Rears Only"
                _ChannelsToPlay = "RearsOnly"
            Case Else
                _ChannelsToPlay = "All"
        End Select


        Dim pos As String = ""

        ' Resumes at the last position only while something is playing, and otherwise the empty
        ' position starts from the beginning.
        If uctrlChannelPlayer1.btnStop.Enabled Then

            pos = _LastChannelPlayerPos

        End If
        Task.Run(Sub() _ChannelPlayer.PlaySelectedChannels(_FileName, _ChannelsToPlay, pos).ConfigureAwait(False))

        _NowPlayingSingleChannel = False


        Await Task.Delay(50)


        ResetHighlightedBorders()

        RaiseEvent ChannelPlayStarted(_FileName)
        uctrlChannelPlayer1.btnStop.Enabled = True


        Await Task.Delay(200)

        HighLightPlayingChannelBorders(_ChannelPlayer.ChannelsPlaying)

        ' The borders are redrawn again after another 200 ms, so a channel set that changes after
        ' the first check is still shown.
        Await Task.Delay(200)

        HighLightPlayingChannelBorders(_ChannelPlayer.ChannelsPlaying)

    End Sub


#End Region


End Class
