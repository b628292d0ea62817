Partial Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        UctrlChannelVolume24 = New uctrlChannelVolume()
        UctrlChannelVolume23 = New uctrlChannelVolume()
        UctrlChannelVolume22 = New uctrlChannelVolume()
        UctrlChannelVolume21 = New uctrlChannelVolume()
        UctrlChannelVolume20 = New uctrlChannelVolume()
        UctrlChannelVolume19 = New uctrlChannelVolume()
        UctrlChannelVolume18 = New uctrlChannelVolume()
        UctrlChannelVolume17 = New uctrlChannelVolume()
        UctrlChannelVolume16 = New uctrlChannelVolume()
        UctrlChannelVolume15 = New uctrlChannelVolume()
        UctrlChannelVolume14 = New uctrlChannelVolume()
        UctrlChannelVolume13 = New uctrlChannelVolume()
        uctrlChannelPlayer1 = New uctrlChannelPlayer()
        lblPlayTime = New DevExpress.XtraEditors.LabelControl()
        UctrlChannelVolume12 = New uctrlChannelVolume()
        UctrlChannelVolume11 = New uctrlChannelVolume()
        UctrlChannelVolume10 = New uctrlChannelVolume()
        UctrlChannelVolume9 = New uctrlChannelVolume()
        lblSampleRate = New DevExpress.XtraEditors.LabelControl()
        UctrlChannelVolume8 = New uctrlChannelVolume()
        UctrlChannelVolume7 = New uctrlChannelVolume()
        UctrlChannelVolume6 = New uctrlChannelVolume()
        UctrlChannelVolume5 = New uctrlChannelVolume()
        UctrlChannelVolume4 = New uctrlChannelVolume()
        UctrlChannelVolume3 = New uctrlChannelVolume()
        UctrlChannelVolume2 = New uctrlChannelVolume()
        lblGain = New DevExpress.XtraEditors.LabelControl()
        LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        UctrlChannelVolume1 = New uctrlChannelVolume()
        MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        GroupControl1.AppearanceCaption.Options.UseTextOptions = True
        GroupControl1.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        GroupControl1.AppearanceCaption.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisPath
        GroupControl1.Controls.Add(UctrlChannelVolume24)
        GroupControl1.Controls.Add(UctrlChannelVolume23)
        GroupControl1.Controls.Add(UctrlChannelVolume22)
        GroupControl1.Controls.Add(UctrlChannelVolume21)
        GroupControl1.Controls.Add(UctrlChannelVolume20)
        GroupControl1.Controls.Add(UctrlChannelVolume19)
        GroupControl1.Controls.Add(UctrlChannelVolume18)
        GroupControl1.Controls.Add(UctrlChannelVolume17)
        GroupControl1.Controls.Add(UctrlChannelVolume16)
        GroupControl1.Controls.Add(UctrlChannelVolume15)
        GroupControl1.Controls.Add(UctrlChannelVolume14)
        GroupControl1.Controls.Add(UctrlChannelVolume13)
        GroupControl1.Controls.Add(uctrlChannelPlayer1)
        GroupControl1.Controls.Add(lblPlayTime)
        GroupControl1.Controls.Add(UctrlChannelVolume12)
        GroupControl1.Controls.Add(UctrlChannelVolume11)
        GroupControl1.Controls.Add(UctrlChannelVolume10)
        GroupControl1.Controls.Add(UctrlChannelVolume9)
        GroupControl1.Controls.Add(lblSampleRate)
        GroupControl1.Controls.Add(UctrlChannelVolume8)
        GroupControl1.Controls.Add(UctrlChannelVolume7)
        GroupControl1.Controls.Add(UctrlChannelVolume6)
        GroupControl1.Controls.Add(UctrlChannelVolume5)
        GroupControl1.Controls.Add(UctrlChannelVolume4)
        GroupControl1.Controls.Add(UctrlChannelVolume3)
        GroupControl1.Controls.Add(UctrlChannelVolume2)
        GroupControl1.Controls.Add(lblGain)
        GroupControl1.Controls.Add(LabelControl2)
        GroupControl1.Controls.Add(LabelControl1)
        GroupControl1.Controls.Add(UctrlChannelVolume1)
        GroupControl1.Location = New Point(4, 0)
        GroupControl1.Margin = New Padding(4, 4, 4, 4)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(2101, 158)
        GroupControl1.TabIndex = 0
        GroupControl1.Text = "File:"
        ' 
        ' UctrlChannelVolume24
        ' 
        UctrlChannelVolume24.Channel = Nothing
        UctrlChannelVolume24.ChannelNo = 1
        UctrlChannelVolume24.DR = 0F
        UctrlChannelVolume24.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume24.Location = New Point(1893, 30)
        UctrlChannelVolume24.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume24.Name = "UctrlChannelVolume24"
        UctrlChannelVolume24.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume24.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume24.Size = New Size(76, 123)
        UctrlChannelVolume24.TabIndex = 112
        UctrlChannelVolume24.Visible = False
        ' 
        ' UctrlChannelVolume23
        ' 
        UctrlChannelVolume23.Channel = Nothing
        UctrlChannelVolume23.ChannelNo = 1
        UctrlChannelVolume23.DR = 0F
        UctrlChannelVolume23.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume23.Location = New Point(1815, 30)
        UctrlChannelVolume23.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume23.Name = "UctrlChannelVolume23"
        UctrlChannelVolume23.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume23.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume23.Size = New Size(76, 123)
        UctrlChannelVolume23.TabIndex = 111
        UctrlChannelVolume23.Visible = False
        ' 
        ' UctrlChannelVolume22
        ' 
        UctrlChannelVolume22.Channel = Nothing
        UctrlChannelVolume22.ChannelNo = 1
        UctrlChannelVolume22.DR = 0F
        UctrlChannelVolume22.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume22.Location = New Point(1737, 30)
        UctrlChannelVolume22.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume22.Name = "UctrlChannelVolume22"
        UctrlChannelVolume22.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume22.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume22.Size = New Size(76, 123)
        UctrlChannelVolume22.TabIndex = 110
        UctrlChannelVolume22.Visible = False
        ' 
        ' UctrlChannelVolume21
        ' 
        UctrlChannelVolume21.Channel = Nothing
        UctrlChannelVolume21.ChannelNo = 1
        UctrlChannelVolume21.DR = 0F
        UctrlChannelVolume21.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume21.Location = New Point(1659, 30)
        UctrlChannelVolume21.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume21.Name = "UctrlChannelVolume21"
        UctrlChannelVolume21.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume21.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume21.Size = New Size(76, 123)
        UctrlChannelVolume21.TabIndex = 109
        UctrlChannelVolume21.Visible = False
        ' 
        ' UctrlChannelVolume20
        ' 
        UctrlChannelVolume20.Channel = Nothing
        UctrlChannelVolume20.ChannelNo = 1
        UctrlChannelVolume20.DR = 0F
        UctrlChannelVolume20.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume20.Location = New Point(1581, 30)
        UctrlChannelVolume20.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume20.Name = "UctrlChannelVolume20"
        UctrlChannelVolume20.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume20.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume20.Size = New Size(76, 123)
        UctrlChannelVolume20.TabIndex = 108
        UctrlChannelVolume20.Visible = False
        ' 
        ' UctrlChannelVolume19
        ' 
        UctrlChannelVolume19.Channel = Nothing
        UctrlChannelVolume19.ChannelNo = 1
        UctrlChannelVolume19.DR = 0F
        UctrlChannelVolume19.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume19.Location = New Point(1503, 30)
        UctrlChannelVolume19.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume19.Name = "UctrlChannelVolume19"
        UctrlChannelVolume19.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume19.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume19.Size = New Size(76, 123)
        UctrlChannelVolume19.TabIndex = 107
        UctrlChannelVolume19.Visible = False
        ' 
        ' UctrlChannelVolume18
        ' 
        UctrlChannelVolume18.Channel = Nothing
        UctrlChannelVolume18.ChannelNo = 1
        UctrlChannelVolume18.DR = 0F
        UctrlChannelVolume18.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume18.Location = New Point(1424, 30)
        UctrlChannelVolume18.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume18.Name = "UctrlChannelVolume18"
        UctrlChannelVolume18.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume18.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume18.Size = New Size(76, 123)
        UctrlChannelVolume18.TabIndex = 106
        UctrlChannelVolume18.Visible = False
        ' 
        ' UctrlChannelVolume17
        ' 
        UctrlChannelVolume17.Channel = Nothing
        UctrlChannelVolume17.ChannelNo = 1
        UctrlChannelVolume17.DR = 0F
        UctrlChannelVolume17.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume17.Location = New Point(1346, 30)
        UctrlChannelVolume17.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume17.Name = "UctrlChannelVolume17"
        UctrlChannelVolume17.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume17.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume17.Size = New Size(76, 123)
        UctrlChannelVolume17.TabIndex = 105
        UctrlChannelVolume17.Visible = False
        ' 
        ' UctrlChannelVolume16
        ' 
        UctrlChannelVolume16.Channel = Nothing
        UctrlChannelVolume16.ChannelNo = 1
        UctrlChannelVolume16.DR = 0F
        UctrlChannelVolume16.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume16.Location = New Point(1268, 30)
        UctrlChannelVolume16.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume16.Name = "UctrlChannelVolume16"
        UctrlChannelVolume16.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume16.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume16.Size = New Size(76, 123)
        UctrlChannelVolume16.TabIndex = 104
        UctrlChannelVolume16.Visible = False
        ' 
        ' UctrlChannelVolume15
        ' 
        UctrlChannelVolume15.Channel = Nothing
        UctrlChannelVolume15.ChannelNo = 1
        UctrlChannelVolume15.DR = 0F
        UctrlChannelVolume15.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume15.Location = New Point(1190, 30)
        UctrlChannelVolume15.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume15.Name = "UctrlChannelVolume15"
        UctrlChannelVolume15.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume15.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume15.Size = New Size(76, 123)
        UctrlChannelVolume15.TabIndex = 103
        UctrlChannelVolume15.Visible = False
        ' 
        ' UctrlChannelVolume14
        ' 
        UctrlChannelVolume14.Channel = Nothing
        UctrlChannelVolume14.ChannelNo = 1
        UctrlChannelVolume14.DR = 0F
        UctrlChannelVolume14.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume14.Location = New Point(1112, 30)
        UctrlChannelVolume14.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume14.Name = "UctrlChannelVolume14"
        UctrlChannelVolume14.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume14.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume14.Size = New Size(76, 123)
        UctrlChannelVolume14.TabIndex = 102
        UctrlChannelVolume14.Visible = False
        ' 
        ' UctrlChannelVolume13
        ' 
        UctrlChannelVolume13.Channel = Nothing
        UctrlChannelVolume13.ChannelNo = 1
        UctrlChannelVolume13.DR = 0F
        UctrlChannelVolume13.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume13.Location = New Point(1034, 30)
        UctrlChannelVolume13.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume13.Name = "UctrlChannelVolume13"
        UctrlChannelVolume13.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume13.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume13.Size = New Size(76, 123)
        UctrlChannelVolume13.TabIndex = 101
        UctrlChannelVolume13.Visible = False
        ' 
        ' uctrlChannelPlayer1
        ' 
        uctrlChannelPlayer1.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        uctrlChannelPlayer1.Location = New Point(1969, 31)
        uctrlChannelPlayer1.Margin = New Padding(5, 5, 5, 5)
        uctrlChannelPlayer1.Name = "uctrlChannelPlayer1"
        uctrlChannelPlayer1.Size = New Size(126, 121)
        uctrlChannelPlayer1.TabIndex = 22
        ' 
        ' lblPlayTime
        ' 
        lblPlayTime.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblPlayTime.Location = New Point(2064, 6)
        lblPlayTime.Margin = New Padding(4, 4, 4, 4)
        lblPlayTime.Name = "lblPlayTime"
        lblPlayTime.Size = New Size(29, 16)
        lblPlayTime.TabIndex = 100
        lblPlayTime.Text = "Time"
        ' 
        ' UctrlChannelVolume12
        ' 
        UctrlChannelVolume12.Channel = Nothing
        UctrlChannelVolume12.ChannelNo = 12
        UctrlChannelVolume12.DR = 0F
        UctrlChannelVolume12.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume12.Location = New Point(955, 30)
        UctrlChannelVolume12.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume12.Name = "UctrlChannelVolume12"
        UctrlChannelVolume12.Peak = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume12.RMS = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume12.Size = New Size(76, 123)
        UctrlChannelVolume12.TabIndex = 18
        UctrlChannelVolume12.Visible = False
        ' 
        ' UctrlChannelVolume11
        ' 
        UctrlChannelVolume11.Channel = Nothing
        UctrlChannelVolume11.ChannelNo = 11
        UctrlChannelVolume11.DR = 0F
        UctrlChannelVolume11.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume11.Location = New Point(877, 30)
        UctrlChannelVolume11.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume11.Name = "UctrlChannelVolume11"
        UctrlChannelVolume11.Peak = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume11.RMS = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume11.Size = New Size(76, 123)
        UctrlChannelVolume11.TabIndex = 17
        UctrlChannelVolume11.Visible = False
        ' 
        ' UctrlChannelVolume10
        ' 
        UctrlChannelVolume10.Channel = Nothing
        UctrlChannelVolume10.ChannelNo = 10
        UctrlChannelVolume10.DR = 0F
        UctrlChannelVolume10.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume10.Location = New Point(799, 30)
        UctrlChannelVolume10.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume10.Name = "UctrlChannelVolume10"
        UctrlChannelVolume10.Peak = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume10.RMS = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume10.Size = New Size(76, 123)
        UctrlChannelVolume10.TabIndex = 16
        UctrlChannelVolume10.Visible = False
        ' 
        ' UctrlChannelVolume9
        ' 
        UctrlChannelVolume9.Channel = Nothing
        UctrlChannelVolume9.ChannelNo = 9
        UctrlChannelVolume9.DR = 0F
        UctrlChannelVolume9.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume9.Location = New Point(721, 30)
        UctrlChannelVolume9.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume9.Name = "UctrlChannelVolume9"
        UctrlChannelVolume9.Peak = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume9.RMS = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume9.Size = New Size(76, 123)
        UctrlChannelVolume9.TabIndex = 15
        UctrlChannelVolume9.Visible = False
        ' 
        ' lblSampleRate
        ' 
        lblSampleRate.Location = New Point(10, 37)
        lblSampleRate.Margin = New Padding(4, 4, 4, 4)
        lblSampleRate.Name = "lblSampleRate"
        lblSampleRate.Size = New Size(73, 16)
        lblSampleRate.TabIndex = 13
        lblSampleRate.Text = "Sample Rate"
        ' 
        ' UctrlChannelVolume8
        ' 
        UctrlChannelVolume8.Channel = Nothing
        UctrlChannelVolume8.ChannelNo = 8
        UctrlChannelVolume8.DR = 0F
        UctrlChannelVolume8.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume8.Location = New Point(643, 30)
        UctrlChannelVolume8.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume8.Name = "UctrlChannelVolume8"
        UctrlChannelVolume8.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume8.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume8.Size = New Size(76, 123)
        UctrlChannelVolume8.TabIndex = 10
        UctrlChannelVolume8.Visible = False
        ' 
        ' UctrlChannelVolume7
        ' 
        UctrlChannelVolume7.Channel = Nothing
        UctrlChannelVolume7.ChannelNo = 7
        UctrlChannelVolume7.DR = 0F
        UctrlChannelVolume7.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume7.Location = New Point(565, 30)
        UctrlChannelVolume7.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume7.Name = "UctrlChannelVolume7"
        UctrlChannelVolume7.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume7.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume7.Size = New Size(76, 123)
        UctrlChannelVolume7.TabIndex = 9
        UctrlChannelVolume7.Visible = False
        ' 
        ' UctrlChannelVolume6
        ' 
        UctrlChannelVolume6.Channel = Nothing
        UctrlChannelVolume6.ChannelNo = 6
        UctrlChannelVolume6.DR = 0F
        UctrlChannelVolume6.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume6.Location = New Point(486, 30)
        UctrlChannelVolume6.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume6.Name = "UctrlChannelVolume6"
        UctrlChannelVolume6.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume6.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume6.Size = New Size(76, 121)
        UctrlChannelVolume6.TabIndex = 8
        UctrlChannelVolume6.Visible = False
        ' 
        ' UctrlChannelVolume5
        ' 
        UctrlChannelVolume5.Channel = Nothing
        UctrlChannelVolume5.ChannelNo = 5
        UctrlChannelVolume5.DR = 0F
        UctrlChannelVolume5.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume5.Location = New Point(408, 30)
        UctrlChannelVolume5.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume5.Name = "UctrlChannelVolume5"
        UctrlChannelVolume5.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume5.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume5.Size = New Size(76, 123)
        UctrlChannelVolume5.TabIndex = 7
        UctrlChannelVolume5.Visible = False
        ' 
        ' UctrlChannelVolume4
        ' 
        UctrlChannelVolume4.Channel = Nothing
        UctrlChannelVolume4.ChannelNo = 4
        UctrlChannelVolume4.DR = 0F
        UctrlChannelVolume4.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume4.Location = New Point(330, 30)
        UctrlChannelVolume4.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume4.Name = "UctrlChannelVolume4"
        UctrlChannelVolume4.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume4.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume4.Size = New Size(76, 123)
        UctrlChannelVolume4.TabIndex = 6
        UctrlChannelVolume4.Visible = False
        ' 
        ' UctrlChannelVolume3
        ' 
        UctrlChannelVolume3.Channel = Nothing
        UctrlChannelVolume3.ChannelNo = 3
        UctrlChannelVolume3.DR = 0F
        UctrlChannelVolume3.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume3.Location = New Point(252, 30)
        UctrlChannelVolume3.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume3.Name = "UctrlChannelVolume3"
        UctrlChannelVolume3.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume3.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume3.Size = New Size(76, 123)
        UctrlChannelVolume3.TabIndex = 5
        UctrlChannelVolume3.Visible = False
        ' 
        ' UctrlChannelVolume2
        ' 
        UctrlChannelVolume2.Channel = Nothing
        UctrlChannelVolume2.ChannelNo = 2
        UctrlChannelVolume2.DR = 0F
        UctrlChannelVolume2.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume2.Location = New Point(174, 30)
        UctrlChannelVolume2.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume2.Name = "UctrlChannelVolume2"
        UctrlChannelVolume2.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume2.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume2.Size = New Size(76, 123)
        UctrlChannelVolume2.TabIndex = 4
        UctrlChannelVolume2.Visible = False
        ' 
        ' lblGain
        ' 
        lblGain.Location = New Point(29, 118)
        lblGain.Margin = New Padding(4, 4, 4, 4)
        lblGain.Name = "lblGain"
        lblGain.Size = New Size(53, 16)
        lblGain.TabIndex = 3
        lblGain.Text = "Gain (db)"
        lblGain.ToolTip = "Double-Click to set all Gains to 0"
        ' 
        ' LabelControl2
        ' 
        LabelControl2.Location = New Point(29, 92)
        LabelControl2.Margin = New Padding(4, 4, 4, 4)
        LabelControl2.Name = "LabelControl2"
        LabelControl2.Size = New Size(54, 16)
        LabelControl2.TabIndex = 2
        LabelControl2.Text = "RMS (db)"
        ' 
        ' LabelControl1
        ' 
        LabelControl1.Location = New Point(29, 69)
        LabelControl1.Margin = New Padding(4, 4, 4, 4)
        LabelControl1.Name = "LabelControl1"
        LabelControl1.Size = New Size(55, 16)
        LabelControl1.TabIndex = 1
        LabelControl1.Text = "Peak (db)"
        ' 
        ' UctrlChannelVolume1
        ' 
        UctrlChannelVolume1.Channel = Nothing
        UctrlChannelVolume1.ChannelNo = 1
        UctrlChannelVolume1.DR = 0F
        UctrlChannelVolume1.Gain = New Decimal(New Integer() {0, 0, 0, 0})
        UctrlChannelVolume1.Location = New Point(96, 30)
        UctrlChannelVolume1.Margin = New Padding(5, 5, 5, 5)
        UctrlChannelVolume1.Name = "UctrlChannelVolume1"
        UctrlChannelVolume1.Peak = New Decimal(New Integer() {1, 0, 0, 262144})
        UctrlChannelVolume1.RMS = New Decimal(New Integer() {2, 0, 0, 262144})
        UctrlChannelVolume1.Size = New Size(76, 123)
        UctrlChannelVolume1.TabIndex = 0
        UctrlChannelVolume1.Visible = False
        ' 
        ' MarqueeProgressBarControl1
        ' 
        MarqueeProgressBarControl1.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        MarqueeProgressBarControl1.EditValue = ""
        MarqueeProgressBarControl1.Location = New Point(99, 159)
        MarqueeProgressBarControl1.Margin = New Padding(4, 4, 4, 4)
        MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        MarqueeProgressBarControl1.Properties.Appearance.Font = New Font("Consolas", 8.25F)
        MarqueeProgressBarControl1.Properties.ShowTitle = True
        MarqueeProgressBarControl1.Size = New Size(1872, 18)
        MarqueeProgressBarControl1.TabIndex = 56
        MarqueeProgressBarControl1.Visible = False
        ' 
        ' uctrlChannelVolumes
        ' 
        AutoScaleDimensions = New SizeF(7F, 16F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(MarqueeProgressBarControl1)
        Controls.Add(GroupControl1)
        DoubleBuffered = True
        Margin = New Padding(4, 4, 4, 4)
        Name = "uctrlChannelVolumes"
        Size = New Size(2108, 178)
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        GroupControl1.PerformLayout()
        CType(MarqueeProgressBarControl1.Properties, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
End Class
