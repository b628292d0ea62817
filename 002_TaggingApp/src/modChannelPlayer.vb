' Supports audio playback controls: one routine fills a channel-selection combo with choices that
' depend on the channel count, and another launches an external player on a file. The two routines
' are independent, and neither keeps state between calls.
Imports System.Diagnostics
Imports System.IO
Imports DevExpress.XtraEditors

Module modChannelPlayer

    ''' <summary>
    ''' Entries are appended without clearing existing items. Five, six and seven channels give the
    ''' same four choices, eight adds Sides Only, and any count outside 2 to 8 adds nothing, though
    ''' the text is still set to All.
    ''' </summary>
    Public Sub LoadPlayChannelCombo(ByRef pcboPlayChannels As ComboBoxEdit, pNoOfChannels As Integer)
        With pcboPlayChannels
            Select Case pNoOfChannels
                Case 2
                    .Properties.Items.Add("All")
                Case 3
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("Front Stereo")
                Case 4
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("Front Stereo")
                    .Properties.Items.Add("Rears Only")
                Case 5
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("All Fronts")
                    .Properties.Items.Add("Front Stereo")
                    .Properties.Items.Add("Rears Only")
                Case 6 'Sometimes Windows and Audacity disagree as to the channel ordering
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("All Fronts")
                    .Properties.Items.Add("Front Stereo")
                    .Properties.Items.Add("Rears Only")
                Case 7
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("All Fronts")
                    .Properties.Items.Add("Front Stereo")
                    .Properties.Items.Add("Rears Only")
                Case 8
                    .Properties.Items.Add("All")
                    .Properties.Items.Add("All Fronts")
                    .Properties.Items.Add("Front Stereo")
                    .Properties.Items.Add("Sides Only")
                    .Properties.Items.Add("Rears Only")
            End Select
            pcboPlayChannels.Text = "All"
        End With
    End Sub

    Public Sub PlayFile(pFileName As String)
        Dim lFFplay As String = pFileName
        Dim lFFPlayArgs As String
        Dim FFPlayPath As String = Path.Combine(AppContext.BaseDirectory, "ffplay.exe")

        ' An empty file name does nothing; a missing file shows an error and returns before any
        ' player is started.
        If pFileName <> "" Then
            If Not File.Exists(pFileName) Then
                XtraMessageBox.Show("Selected File does not exist " & lFFplay, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' By default, ffplay.exe beside the executable plays the file, which it receives after
            ' -i. When mpvnet is installed at the first fixed path, it replaces ffplay and gets
            ' the quoted path alone.
            lFFPlayArgs = "-i """ & lFFplay & """"
            If File.Exists("C:\Program Files\MPVNET Player\mpvnet.exe") Then
                FFPlayPath = """C:\Program Files\MPVNET Player\mpvnet.exe"""
                lFFPlayArgs = """" & lFFplay & """"
            ElseIf File.Exists("C:\Program Files\mpv.net\mpvnet.exe") Then
            End If

            Try
                Using lProcess As New Process()
                    ' With shell execution off, CreateNoWindow hides a console window for the
                    ' player. The call does not wait for the player to exit, and disposing the
                    ' Process object only releases its handle while the player keeps running.
                    lProcess.StartInfo.CreateNoWindow = True
                    lProcess.StartInfo.UseShellExecute = False
                    lProcess.StartInfo.RedirectStandardOutput = False
                    lProcess.StartInfo.RedirectStandardError = False
                    lProcess.StartInfo.FileName = FFPlayPath
                    lProcess.StartInfo.Arguments = lFFPlayArgs
                    lProcess.Start()
                End Using
            Catch ex As Exception
                ' Start failures, such as a missing player executable, are reported with the path
                ' tried and the exception message.
                XtraMessageBox.Show("Error running external program: " & FFPlayPath & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Module
