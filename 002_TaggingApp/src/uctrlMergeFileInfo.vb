''' <summary>
''' Displays one input file's channel number, channel name and file name as labels. ChannelNo keeps
''' its integer in a field and mirrors it to its label, while the two text properties read and write
''' their labels directly.
''' </summary>
Public Class uctrlMergeFileInfo
    Inherits DevExpress.XtraEditors.XtraUserControl
    Private _ChannelNo As Integer = 0
    Public Property ChannelNo As Integer
        Get
            Return _ChannelNo
        End Get
        Set(ByVal value As Integer)
            _ChannelNo = value
            lblChannelNo.Text = value.ToString
        End Set
    End Property
    Public Property ChannelName As String
        Get
            Return lblChannelName.Text
        End Get
        Set(ByVal value As String)
            lblChannelName.Text = value
        End Set
    End Property
    Public Property FileName As String
        Get
            Return lblFileName.Text
        End Get
        Set(ByVal value As String)
            lblFileName.Text = value
        End Set
    End Property


End Class
