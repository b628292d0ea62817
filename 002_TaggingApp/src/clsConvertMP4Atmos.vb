Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Re-wraps the TrueHD (Atmos) audio that an M4A carries under the MP4 codec ID "mlpa" into a
''' Matroska audio file, whose codec ID is A_TRUEHD, so players that only know TrueHD by that ID
''' play it. The stream is copied, not re-encoded, and the tags go with it.
''' </summary>
Public Class clsConvertMP4Atmos

    ''' <summary>
    ''' Writes name.mka as the backup folder says ("" beside the source, which is then removed;
    ''' "#REMIXED#" in a Remixed folder beside it; otherwise under FOLDER\source folder name).
    ''' </summary>
    Public Async Function ConvertCodecIDFromMLPAtoTRUEHD(pFileName As String, pBackUpParentFolder As String) As Task(Of Boolean)
        If Not File.Exists(pFileName) Then Return False
        Dim lSource As New FileInfo(pFileName)
        Dim lFolder As String
        If pBackUpParentFolder = "" Then
            lFolder = lSource.Directory.FullName
        ElseIf pBackUpParentFolder = "#REMIXED#" Then
            lFolder = Path.Combine(lSource.Directory.FullName, "Remixed")
        Else
            lFolder = Path.Combine(pBackUpParentFolder, lSource.Directory.Name)
        End If
        If Not Directory.Exists(lFolder) Then Directory.CreateDirectory(lFolder)
        Dim lOutput As String = Path.Combine(lFolder, Path.GetFileNameWithoutExtension(pFileName) & ".mka")

        Dim lArguments As String = "-hide_banner -y -i """ & pFileName & """ -map 0:a -map_metadata 0 -c copy -strict -2 """ & lOutput & """"
        Await Task.Run(Sub() RunFFmpeg(lArguments))

        If File.Exists(lOutput) AndAlso New FileInfo(lOutput).Length > 0 Then
            If pBackUpParentFolder = "" Then
                Try
                    File.Delete(pFileName)
                Catch ex As Exception
                    XtraMessageBox.Show("Error deleting: " & pFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            Return True
        End If
        Return False
    End Function

    Private Sub RunFFmpeg(pArguments As String)
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.FileName = Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
                lProcess.StartInfo.Arguments = pArguments
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
