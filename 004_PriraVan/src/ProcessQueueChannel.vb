Imports System.Threading.Channels
Public NotInheritable Class ProcessQueueChannel
    ''' <summary>
    ''' One unbounded channel is shared by the whole process, so writes never wait for space and
    ''' unread messages stay in memory.
    ''' </summary>
    Private Shared _Instance As Channel(Of ChannelMessage) = Channel.CreateUnbounded(Of ChannelMessage)()

    Public Shared ReadOnly Property Instance() As Channel(Of ChannelMessage)
        Get
            Return _Instance
        End Get
    End Property
End Class

''' <summary>
''' Class to hold channel messages
''' </summary>
Public Class ChannelMessage
    Friend ProcessMessage As ProcessMessage

    Friend Sub New(pMessage As ProcessMessage)
        ProcessMessage = pMessage
    End Sub
End Class


''' <summary>
''' message class for process messages
''' </summary>
Public Class ProcessMessage
    Friend MessageType As String
    Friend Messagedata As Object


End Class
