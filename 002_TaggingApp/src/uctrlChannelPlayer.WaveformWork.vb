Partial Class uctrlChannelPlayer

    Private _ucCWF As uctrlChannelWaveForms
    Private _FileName As String = ""

    ''' <summary>
    ''' The waveform work panel; created on first use inside the control that hosts this player,
    ''' hidden until shown.
    ''' </summary>
    Public ReadOnly Property ucCWF As uctrlChannelWaveForms
        Get
            If _ucCWF Is Nothing Then
                _ucCWF = New uctrlChannelWaveForms With {.Visible = False}
                Dim lHost As Control = If(Me.Parent, CType(Me, Control))
                lHost.Controls.Add(_ucCWF)
            End If
            Return _ucCWF
        End Get
    End Property

    ''' <summary>
    ''' 0: no waveform view; 1: the chart view of every channel (frmWaveforms3).
    ''' </summary>
    Public Property WaveformComponentType As Integer = 1

    ''' <summary>
    ''' True when no earlier file's waveform work is still running, so a new file can be started.
    ''' </summary>
    Public ReadOnly Property OddEvenControlsReady As Boolean
        Get
            Return _ucCWF Is Nothing OrElse _ucCWF.Tasks.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' Setting a file starts its waveform work: its channels' DR (ucCWF.DRMeter) and the waveform
    ''' view, which opens when the samples are read.
    ''' </summary>
    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
            If WaveformComponentType <> 0 AndAlso value <> "" AndAlso IO.File.Exists(value) Then
                ucCWF.Start(value, Me)
            End If
        End Set
    End Property
End Class
