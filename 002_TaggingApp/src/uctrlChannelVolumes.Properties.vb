' Holds the file-level audio facts of the channel volume control and reloads the control when a
' file name is set. Setting FileName clears the dynamic range and play-time labels, shows the name
' in the group caption, saves the group's border color, then calls SetupControl and repaints. The
' read-only properties return backing fields set elsewhere in the class. GetChannelControl maps a
' one-based channel number onto the per-channel control list.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows
Imports Microsoft.VisualBasic.Logging
Imports MMH.Database
Imports MMH.Database.Stats
Imports TaggingLibrary
Imports System.Net.WebRequestMethods

Partial Public Class uctrlChannelVolumes
    Inherits DevExpress.XtraEditors.XtraUserControl

    Private WithEvents _ChannelPlayer As clsChannelPlayer

    Friend Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
            ' The file to play starts out as the chosen file, so later changes to _FileNameToPlay
            ' leave FileName itself unchanged.
            _FileNameToPlay = _FileName
            ' An empty name only stores the value and skips the reset and setup, so the previous
            ' display stays on screen.
            If _FileName <> "" Then
                Me.uctrlChannelPlayer1.lblDR.Text = ""
                Me.lblPlayTime.Text = ""
                GroupControl1.Text = "File: " & value & "                   "
                _ChannelDefaultBorderColor = Me.GroupControl1.Appearance.BorderColor
                ' Any exception from setup or repaint is swallowed, so a failed load leaves the
                ' labels cleared and the caption updated without raising an error.
                Try
                    SetupControl()
                    Me.Refresh()
                Catch ex As Exception

                End Try
                ' Processes pending window messages so the cleared labels and new caption paint
                ' before the setter returns.
                Application.DoEvents()
            End If
        End Set
    End Property
    Private Sub GroupControl1_Resize(sender As Object, e As EventArgs) Handles GroupControl1.Resize
        Me.GroupControl1.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        ' Path-style trimming puts the ellipsis in the middle of a long file path, so the file
        ' name at its end stays visible when the group narrows.
        Me.GroupControl1.AppearanceCaption.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisPath
    End Sub


    Public ReadOnly Property FileNameOnlyNoPath As String
        Get
            Return _FileNameOnlyNoPath
        End Get
    End Property
    Public ReadOnly Property NumberOfChannels() As Integer
        Get
            Return _NoOfChannels
        End Get
    End Property


    Public ReadOnly Property Samplerate() As Integer
        Get
            Return _SampleRate
        End Get
    End Property
    Public ReadOnly Property BitDepth() As Integer
        Get
            Return _BitDepth
        End Get
    End Property
    Public ReadOnly Property EditGainAllowed() As Boolean
        Get
            Return _EditGainAllowed
        End Get
    End Property
    Public ReadOnly Property BitRate() As Integer
        Get
            Return _BiteRate
        End Get
    End Property
    Public WriteOnly Property CheckDifference As Double
        Set(value As Double)
            _CheckDifference = value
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

    Public ReadOnly Property OverallPeak As Single
        Get
            Return _OverallPeak
        End Get
    End Property

    Public ReadOnly Property OverallRMS As Single
        Get
            Return _OverallRMS
        End Get
    End Property

    Public ReadOnly Property Duration As String
        Get
            Return _Duration
        End Get
    End Property

    Public Function GetChannelControl(pChannelNo As Integer) As uctrlChannelVolume
        ' Channel 1 returns element 0, and a channel number of 0 indexes before the list.
        Return _ChannelControls(pChannelNo - 1)
    End Function

End Class
