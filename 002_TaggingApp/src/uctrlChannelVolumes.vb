' Declares the state, child controls and disposal for a DevExpress user control that groups
' channel volume controls, a channel player, a marquee progress bar and labels for gain, sample
' rate and play time. The constructor only builds the designer layout, so every private field
' keeps its initial value (empty string, zero, False, or _IsSettingUp as True) until other code
' assigns it. The three public events let a host react without this control holding a reference to
' it.
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields stay Nothing until InitializeComponent creates them, and their event
    ''' handlers attach when they are assigned.
    ''' </summary>
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents UctrlChannelVolume8 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume7 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume6 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume5 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume4 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume3 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume2 As uctrlChannelVolume
    Friend WithEvents lblGain As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents UctrlChannelVolume1 As uctrlChannelVolume
    Friend WithEvents MarqueeProgressBarControl1 As DevExpress.XtraEditors.MarqueeProgressBarControl
    Friend WithEvents lblSampleRate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents UctrlChannelVolume10 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume9 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume12 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume11 As uctrlChannelVolume
    Friend WithEvents lblPlayTime As DevExpress.XtraEditors.LabelControl
    Friend WithEvents uctrlChannelPlayer1 As uctrlChannelPlayer
    Friend WithEvents UctrlChannelVolume24 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume23 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume22 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume21 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume20 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume19 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume18 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume17 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume16 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume15 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume14 As uctrlChannelVolume
    Friend WithEvents UctrlChannelVolume13 As uctrlChannelVolume

    Private _FileName As String = ""
    Private _OutputFileName As String = ""
    ''' <summary>
    ''' Extensions are kept as one space-separated string, not a collection.
    ''' </summary>
    Private mFileTypeSupportingEditingVolume As String = ".flac .wav .w64 .wv .dsf .dff"
    Private _EditGainAllowed As Boolean = False

    Private _BackUpParentFolder As String = ""
    Private _NoOfChannels As Integer = 0
    Private _ChannelLayout As String = ""
    Private _BitDepth As Integer = 0
    Private _SampleRate As Integer = 0
    Private _BiteRate As Integer = 0
    ''' <summary>
    ''' Created at construction, so this list is empty rather than Nothing before any channel is
    ''' added.
    ''' </summary>
    Private _ChannelControls As New List(Of uctrlChannelVolume)
    Private _LastChannelPlayerPos As String = ""
    Private _LastDoubleClickPlayerPos As String = ""
    Private _ChannelsToPlay As String = "All"
    Private _IsSettingUp As Boolean = True
    ''' <summary>
    ''' In VB, RaiseEvent on an event with no attached handler does nothing, so hosts need not
    ''' subscribe.
    ''' </summary>
    Public Event ChannelPlayStarted As ChannelPlayStartedEventHandler
    Private _FileNameToPlay As String = ""
    Private _NowPlayingSingleChannel As Boolean = False
    ''' <summary>
    ''' Unlike _ChannelControls, these lists are not created here and stay Nothing until assigned.
    ''' </summary>
    Private _AllChannelsPlayingList As List(Of Integer)
    Private _ChannelDefaultBorderColor As Color
    Private _CheckDifference As Double = 0
    ''' <summary>
    ''' A fixed en-US culture gives a period as the decimal separator, whatever the machine's
    ''' regional settings.
    ''' </summary>
    Private _cult As New Globalization.CultureInfo("en-US")
    Public Event UpdateProgressBar As UpdateProgressBarEventHandler
    Public Event ShowMarqueProgressBar As ShowMarqueProgressBarEventHandler
    Private _FileNameOnlyNoPath As String
    Private _Dr As Single
    Private _OverallPeak As Single
    Private _OverallRMS As Single
    Private _Duration As String
    Private _NoMoreChanneldata As Boolean = False
    Private _PeakList As List(Of String)
    Private _RMSList As List(Of String)
    Private _ProgressCount As Integer = 0
    Private _WaveformProcessing As Boolean = False
    Private _LowestPeak As Single = 0.0F
    Private _AveragePeak As Decimal = 0

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents child controls are Nothing before
    ''' it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only when disposing is True and the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
