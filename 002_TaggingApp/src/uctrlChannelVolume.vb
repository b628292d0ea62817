' Shows one channel's peak and RMS levels as two-decimal labels and holds an editable gain in a
' spin editor. A Peak above 0.0001 turns its label red; otherwise it takes the RMS label's colour.
' Double-clicking the group box raises ChannelDoubleClick with the channel number and this
' control.
Imports DevExpress.XtraEditors


Public Class uctrlChannelVolume
    Public Event ChannelDoubleClick(ChannelNo As Integer, pChannelControl As uctrlChannelVolume)
    Private _ChannelNo As Integer
    Private _Channel As String
    Private _Peak As Decimal = 0
    Private _RMS As Decimal = 0
    Private _Gain As Decimal = 0
    Private _Dr As Single = 0

    Public Property ChannelNo As Integer
        Get
            Return _ChannelNo
        End Get
        Set(value As Integer)
            _ChannelNo = value
        End Set
    End Property

    Public Property Channel As String
        Get
            Return _Channel
        End Get
        Set(value As String)
            _Channel = value
        End Set
    End Property


    Public Property Peak As Decimal
        Get
            Return _Peak
        End Get
        Set(value As Decimal)
            _Peak = value
            lblPeak.Text = value.ToString("F2")
            If value > 0.0001 Then
                lblPeak.ForeColor = Color.Red
            Else
                lblPeak.ForeColor = lblRMS.ForeColor
            End If
        End Set
    End Property

    Public Property RMS As Decimal
        Get
            Return _RMS
        End Get
        Set(value As Decimal)
            _RMS = value
            lblRMS.Text = value.ToString("F2")
        End Set
    End Property
    ''' <summary>
    ''' Gain reads the spin editor's current value rather than _Gain, so it returns edits made in
    ''' the editor; _Gain only keeps the last value assigned in code.
    ''' </summary>
    Public Property Gain As Decimal
        Get
            Return spinGain.Value
        End Get
        Set(value As Decimal)
            _Gain = value
            spinGain.Value = _Gain
        End Set
    End Property
    Public Property DR As Single
        Get
            Return _Dr
        End Get
        Set(value As Single)
            _Dr = value
        End Set
    End Property

    Private Sub GroupControl1_DoubleClick(sender As Object, e As EventArgs) Handles GroupControl1.DoubleClick
        RaiseEvent ChannelDoubleClick(_ChannelNo, Me)
    End Sub

    Private Sub spinGain_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles spinGain.MouseDoubleClick
        ' A double-click within 38 pixels of the editor's left edge resets the gain to zero;
        ' clicks further right leave it unchanged.
        If e.Location.X < 38 Then
            spinGain.EditValue = 0.0
        End If

    End Sub
End Class
