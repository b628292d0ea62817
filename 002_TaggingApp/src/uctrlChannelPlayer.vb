' Turns clicks on its buttons into events of its own, so the host form handles play, stop,
' waveform and gain actions. The host fills a channel combo box through ChannelOutputs and is told
' of a choice only when the popup closes normally. The host also enables or disables buttons
' through the setter methods.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Public Class uctrlChannelPlayer
    Public Event Play_Click()
    Public Event Stop_Click()
    Public Event WaveForm_Click()
    Public Event Apply_Click()
    Public Event Channel_Output_Changed(ChannelToPlay As String)

    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        RaiseEvent Play_Click()
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        RaiseEvent Stop_Click()
    End Sub

    Private Sub btnChannelOutput_Click(sender As Object, e As EventArgs) Handles btnChannelOutput.Click
        ' This button only opens the dropdown; the choice is reported later from CloseUp.
        cboPlayChannels.ShowPopup()
    End Sub

    Private Sub btnViewWaveForm_Click(sender As Object, e As EventArgs) Handles btnViewWaveForm.Click
        RaiseEvent WaveForm_Click()
    End Sub

    Private Sub btnApplyGain_Click(sender As Object, e As EventArgs) Handles btnApplyGain.Click
        RaiseEvent Apply_Click()
    End Sub

    Private Sub cboPlayChannels_CloseUp(sender As Object, e As CloseUpEventArgs) Handles cboPlayChannels.CloseUp
        ' A popup closed any other way raises nothing, so the host keeps its previous channel.
        If e.CloseMode = PopupCloseMode.Normal Then
            RaiseEvent Channel_Output_Changed(e.Value)
        End If
    End Sub

    Public WriteOnly Property ChannelOutputs As List(Of String)
        Set(value As List(Of String))
            ' Clearing first makes each assignment replace the items instead of appending to them;
            ' assigning Nothing throws in the loop.
            cboPlayChannels.Properties.Items.Clear()
            For Each sOption In value
                cboPlayChannels.Properties.Items.Add(sOption)
            Next
        End Set
    End Property

    Public ReadOnly Property ChannelOutputValue As String
        Get
            Return cboPlayChannels.Text
        End Get
    End Property

    Public Sub PlayButtonEnabled(pValue As Boolean)
        btnPlay.Enabled = pValue
    End Sub

    Public Sub StopButtonEnabled(pValue As Boolean)
        btnStop.Enabled = pValue
    End Sub

    Public Sub ApplyGainButtonEnabled(pValue As Boolean)
        btnApplyGain.Enabled = pValue
    End Sub
End Class
