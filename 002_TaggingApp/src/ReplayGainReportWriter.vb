Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Runs the loudness meter for ReplayGain analysis and makes sure its report ends up in the
''' ReplayGain text file named at construction: if the tool did not write the file itself, what it
''' printed is written there, so RunReplyaGainAndCaptureOutput-style readers always find it.
''' </summary>
Public Class ReplayGainReportWriter
    Private ReadOnly _OutputFile As String

    Public Sub New(pOutputFile As String)
        _OutputFile = pOutputFile
    End Sub

    ''' <summary>
    ''' Runs pExePathAndName (quotes around the path are allowed) with pArguments and waits for it
    ''' to exit. Returns False when the tool could not be started.
    ''' </summary>
    Public Function StartProcess(pExePathAndName As String, pArguments As String) As Boolean
        Dim lOutput As New System.Text.StringBuilder
        Try
            Using lProcess As New Process()
                lProcess.StartInfo.FileName = pExePathAndName.Trim.Trim(""""c)
                lProcess.StartInfo.Arguments = pArguments
                lProcess.StartInfo.CreateNoWindow = True
                lProcess.StartInfo.UseShellExecute = False
                lProcess.StartInfo.RedirectStandardOutput = True
                lProcess.StartInfo.RedirectStandardError = True
                AddHandler lProcess.ErrorDataReceived, Sub(s, e)
                                                           If e.Data IsNot Nothing Then
                                                               SyncLock lOutput
                                                                   lOutput.AppendLine(e.Data)
                                                               End SyncLock
                                                           End If
                                                       End Sub
                lProcess.Start()
                lProcess.BeginErrorReadLine()
                Dim lStdOut As String = lProcess.StandardOutput.ReadToEnd()
                lProcess.WaitForExit()
                SyncLock lOutput
                    lOutput.Insert(0, lStdOut)
                End SyncLock
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  " & pExePathAndName & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Try
            If Not File.Exists(_OutputFile) AndAlso lOutput.Length > 0 Then
                File.WriteAllText(_OutputFile, lOutput.ToString)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error writing ReplayGain file: " & _OutputFile & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return True
    End Function
End Class
