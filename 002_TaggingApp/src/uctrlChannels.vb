' A user control that shows up to eight channel checkboxes and reports which ones the user picked.
' Setting ChannelLayoutName labels the boxes from a named layout. If that lookup throws, labels
' come from a fixed table keyed by the stored channel count, so ChannelCount must be set before
' ChannelLayoutName for the fallback to see it. Both setup paths only ever set Visible to True,
' never False. A separate all-channels checkbox overrides and disables the per-channel boxes. The
' FL to BR properties read and write the boxes by position, whatever label is showing.
Imports VelsaVo

Public Class uctrlChannels
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Channel-mapping helper shared by the layout lookup and the translation of each channel name
    ''' into its displayed label.
    ''' </summary>
    Dim mChannelMapping As New clsChannleMapping
    Dim _Enabled As Boolean = False
    Dim _ChannelLayoutName As String = ""
    ''' <summary>
    ''' Read only by the fallback path in SetUpControlUI, so it holds whatever was last assigned, or
    ''' 0 if nothing was.
    ''' </summary>
    Dim _ChannelCount As Integer = 0
    Dim newPropertyValue As List(Of Integer)

    ''' <summary>
    ''' Each assignment rebuilds the checkbox labels immediately.
    ''' </summary>
    WriteOnly Property ChannelLayoutName() As String
        Set(ByVal value As String)
            _ChannelLayoutName = value
            SetUpControlUI(value)
        End Set
    End Property

    ''' <summary>
    ''' Built from each box's Checked state alone, without regard to Visible or Enabled. For
    ''' example, boxes 1 and 3 checked gives "|1|3|", none checked gives "|", and the all-channels
    ''' box checked gives "ALL" whatever the other boxes hold.
    ''' </summary>
    ReadOnly Property ChannelsToConvert As String
        Get
            ' The leading pipe, plus a pipe after each number, leaves every channel number
            ' enclosed by pipes, e.g. "|2|".
            Dim ret As String = "|"
            If chkProcessAllChannels.Checked Then
                ret = "ALL"
            Else
                If CheckEdit1.Checked Then
                    ret = ret & "1|"
                End If
                If CheckEdit2.Checked Then
                    ret = ret & "2|"
                End If
                If CheckEdit3.Checked Then
                    ret = ret & "3|"
                End If
                If CheckEdit4.Checked Then
                    ret = ret & "4|"
                End If
                If CheckEdit5.Checked Then
                    ret = ret & "5|"
                End If
                If CheckEdit6.Checked Then
                    ret = ret & "6|"
                End If
                If CheckEdit7.Checked Then
                    ret = ret & "7|"
                End If
                If CheckEdit8.Checked Then
                    ret = ret & "8|"
                End If
            End If

            Return ret

        End Get
    End Property
    ''' <summary>
    ''' Any exception from the layout lookup sends control to the count-based fallback and skips the
    ''' rest of this routine. On success, the layout's channel names fill boxes 1 to 8 in order.
    ''' </summary>
    Private Sub SetUpControlUI(ByVal pChannelLayoutName As String)
        Dim mAudioTrackLayout As clsChannleMapping.ChannelMap
        Dim i As Integer
        Try
            mAudioTrackLayout = mChannelMapping.FindChannelMapFromName(pChannelLayoutName)
        Catch ex As Exception
            SetUpControlUIbyChannleCount(_ChannelCount)
            Exit Sub
        End Try
        ' 1-based position of the current channel name, matched against boxes 1 to 8. Names from
        ' the ninth onward fall through the Select Case and are ignored.
        i = 1
        For Each channelName As String In mAudioTrackLayout.ChannelNames
            Select Case i
                Case 1
                    CheckEdit1.Visible = True
                    ' The label shown is the translated name, not the raw channel name from the
                    ' layout.
                    CheckEdit1.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 2
                    CheckEdit2.Visible = True
                    CheckEdit2.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 3
                    CheckEdit3.Visible = True
                    CheckEdit3.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 4
                    CheckEdit4.Visible = True
                    CheckEdit4.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 5
                    CheckEdit5.Visible = True
                    CheckEdit5.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 6
                    CheckEdit6.Visible = True
                    CheckEdit6.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 7
                    CheckEdit7.Visible = True
                    CheckEdit7.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
                Case 8
                    CheckEdit8.Visible = True
                    CheckEdit8.Text = mChannelMapping.TranslateChannelNameToUserDefined(channelName)
            End Select
            i = i + 1
        Next
        ' Forces a repaint after the visibility and label changes.
        Invalidate()

    End Sub

    ''' <summary>
    ''' Stores the value only and does not touch the UI, so it takes effect at the next
    ''' ChannelLayoutName assignment, and only when that layout lookup fails.
    ''' </summary>
    WriteOnly Property ChannelCount() As Integer
        Set(ByVal value As Integer)
            _ChannelCount = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed labels per channel count. For 4 channels, box 3 is SL. At 5 channels, C is inserted at
    ''' box 3, shifting SL and SR to boxes 4 and 5. At 6 channels, LFE takes box 4. At 8 channels,
    ''' BL and BR are added. Counts of 1, 7 or any other value leave every box as it was.
    ''' </summary>
    Private Sub SetUpControlUIbyChannleCount(ByVal pChannelCount As Integer)
        Select Case pChannelCount
            Case 1
            Case 2
                CheckEdit1.Visible = True
                CheckEdit1.Text = "L"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "R"
            Case 3
                CheckEdit1.Visible = True
                CheckEdit1.Text = "L"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "R"
                CheckEdit3.Visible = True
                ' The third box at a count of 3 is labelled with its number rather than a channel
                ' name.
                CheckEdit3.Text = "3"
            Case 4
                CheckEdit1.Visible = True
                CheckEdit1.Text = "FL"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "FR"
                CheckEdit3.Visible = True
                CheckEdit3.Text = "SL"
                CheckEdit4.Visible = True
                CheckEdit4.Text = "SR"
            Case 5
                CheckEdit1.Visible = True
                CheckEdit1.Text = "FL"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "FR"
                CheckEdit3.Visible = True
                CheckEdit3.Text = "C"
                CheckEdit4.Visible = True
                CheckEdit4.Text = "SL"
                CheckEdit5.Visible = True
                CheckEdit5.Text = "SR"
            Case 6
                CheckEdit1.Visible = True
                CheckEdit1.Text = "FL"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "FR"
                CheckEdit3.Visible = True
                CheckEdit3.Text = "C"
                CheckEdit4.Visible = True
                CheckEdit4.Text = "LFE"
                CheckEdit5.Visible = True
                CheckEdit5.Text = "SL"
                CheckEdit6.Visible = True
                CheckEdit6.Text = "SR"
            Case 8
                CheckEdit1.Visible = True
                CheckEdit1.Text = "FL"
                CheckEdit2.Visible = True
                CheckEdit2.Text = "FR"
                CheckEdit3.Visible = True
                CheckEdit3.Text = "C"
                CheckEdit4.Visible = True
                CheckEdit4.Text = "LFE"
                CheckEdit5.Visible = True
                CheckEdit5.Text = "SL"
                CheckEdit6.Visible = True
                CheckEdit6.Text = "SR"
                CheckEdit7.Visible = True
                CheckEdit7.Text = "BL"
                CheckEdit8.Visible = True
                CheckEdit8.Text = "BR"
            Case Else

        End Select
        Invalidate()

    End Sub

    ''' <summary>
    ''' Checking all-channels disables all eight boxes and unchecking re-enables them. Their Checked
    ''' states are left unchanged, so earlier selections return once all-channels is cleared.
    ''' </summary>
    Private Sub chkProcessAllChannels_CheckedChanged(sender As Object, e As EventArgs) Handles chkProcessAllChannels.CheckedChanged
        Dim v As Boolean

        If chkProcessAllChannels.Checked Then
            v = False
        Else
            v = True
        End If

        CheckEdit1.Enabled = v
        CheckEdit2.Enabled = v
        CheckEdit3.Enabled = v
        CheckEdit4.Enabled = v
        CheckEdit5.Enabled = v
        CheckEdit6.Enabled = v
        CheckEdit7.Enabled = v
        CheckEdit8.Enabled = v

    End Sub

    ''' <summary>
    ''' Reads and writes the all-channels checkbox directly.
    ''' </summary>
    Public Property AllChannels As Boolean
        Get
            Return chkProcessAllChannels.Checked
        End Get
        Set(value As Boolean)
            chkProcessAllChannels.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' FL through BR are bound to box positions 1 to 8, not to labels. For example, in the
    ''' 4-channel fallback, box 3 shows SL but is read through property C.
    ''' </summary>
    Public Property FL As Boolean
        Get
            Return CheckEdit1.Checked
        End Get
        Set(value As Boolean)
            CheckEdit1.Checked = value
        End Set
    End Property

    Public Property FR As Boolean
        Get
            Return CheckEdit2.Checked
        End Get
        Set(value As Boolean)
            CheckEdit2.Checked = value
        End Set
    End Property
    Public Property C As Boolean
        Get
            Return CheckEdit3.Checked
        End Get
        Set(value As Boolean)
            CheckEdit3.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Box 4 is labelled LFE only in the 6- and 8-channel fallbacks. In the 5-channel fallback, the
    ''' same box is labelled SL.
    ''' </summary>
    Public Property LFE As Boolean
        Get
            Return CheckEdit4.Checked
        End Get
        Set(value As Boolean)
            CheckEdit4.Checked = value
        End Set
    End Property
    Public Property SL As Boolean
        Get
            Return CheckEdit5.Checked
        End Get
        Set(value As Boolean)
            CheckEdit5.Checked = value
        End Set
    End Property
    Public Property SR As Boolean
        Get
            Return CheckEdit6.Checked
        End Get
        Set(value As Boolean)
            CheckEdit6.Checked = value
        End Set
    End Property
    Public Property BL As Boolean
        Get
            Return CheckEdit7.Checked
        End Get
        Set(value As Boolean)
            CheckEdit7.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Box 8 is given a label only by the 8-channel fallback or by a layout with at least eight
    ''' names.
    ''' </summary>
    Public Property BR As Boolean
        Get
            Return CheckEdit8.Checked
        End Get
        Set(value As Boolean)
            CheckEdit8.Checked = value
        End Set
    End Property


End Class
