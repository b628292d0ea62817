''' <summary>
''' Holds a channel's number, name and delay; Delay reads spinGain directly, so user edits show, and
''' setting it updates spinGain.
''' </summary>
Public Class uctrlChannelDelay

    Public Property ChannelNo As Integer
    Public Property Channel As String

    Private _Delay As Decimal = 0D
    Public Property Delay As Decimal
        Get
            Return spinGain.Value
        End Get
        Set(value As Decimal)
            _Delay = value
            spinGain.Value = _Delay
        End Set
    End Property

End Class
