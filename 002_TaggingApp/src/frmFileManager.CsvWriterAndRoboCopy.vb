Imports DevExpress.XtraEditors

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm
    Public Delegate Sub AddNewRowEventHandler(ByVal pInfo As List(Of String))
    Public Delegate Sub AddNewSongToPlayListEventHandler(ByVal pfilePath As String)

    Private Structure MusicFileInfo
        Dim SongTitle As String
        Dim FullFileName As String
        Dim Artist As String
        Dim PlayTimeSecs As String
    End Structure
End Class
Public Class CSVWriter
    Private objWriter As System.IO.StreamWriter
    Private _CSVExportFolder As String
    Private _CSVFileName As String
    Public Function CreateNewCSVFile(ByVal pCSVExportFolder As String, ByVal pCSVFileName As String) As Boolean
        Try
            _CSVExportFolder = pCSVExportFolder
            _CSVFileName = pCSVFileName
            ' Creates the file if missing, otherwise appends to it; any failure, such as a missing
            ' folder, returns False.
            objWriter = System.IO.File.AppendText(System.IO.Path.Combine(pCSVExportFolder, pCSVFileName))
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Sub UpdateCSVfile(ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String, ByVal p5 As String, ByVal p6 As String, Optional p7 As String = "",
                             Optional p8 As String = "", Optional p9 As String = "")
        Dim csvline As String

        Try

            ' Always nine fields; omitted optional ones give empty fields, so six values a..f
            ' produce "a,b,c,d,e,f,,,".
            csvline = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8}", frmFileManager.CheckIfComma(p1), frmFileManager.CheckIfComma(p2), frmFileManager.CheckIfComma(p3), frmFileManager.CheckIfComma(p4), frmFileManager.CheckIfComma(p5), frmFileManager.CheckIfComma(p6), frmFileManager.CheckIfComma(p7), frmFileManager.CheckIfComma(p8), frmFileManager.CheckIfComma(p9))
            objWriter.Write(csvline)
            objWriter.Write(Environment.NewLine)

        Catch ex As Exception
            ' A failed row is reported and skipped; later calls still try to write.
            XtraMessageBox.Show("Error writing: " & System.IO.Path.Combine(_CSVExportFolder, _CSVFileName) & " file - " & ex.Message)
        End Try

    End Sub
    Public Sub Close()
        Try
            ' Close may be called when no file was opened; a Nothing writer is skipped.
            If Not objWriter Is Nothing Then
                objWriter.Close()
                objWriter.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

Class clsRunRoboCopyWithProgress
    Public Event CurrentFileCopying(pFileName As String)
    Private Sub RunExeBGAndGetOutput(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String)
        Dim CurrentFileBeingCopied As String = ""
        Try
            Dim psi As ProcessStartInfo = New ProcessStartInfo(pExePathAndName, pCommandLineArgs)

            ' ProcessStartInfo class has properties that dictate what will be done with the output text       
            'The ProcessStartInfo.UseShellExecute Property dictates that the output should not display in a DOS window
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.RedirectStandardError = True
            psi.RedirectStandardOutput = True
            ' The ProcessStartInfo.RedirectStandardOutput Property allows the output text to be read by the StreamReader class
            ' PLUS  You need the Process class to execute the ProcessStartInfo
            Dim p As New Process
            p.StartInfo = psi
            ' start the process before reading the output stream
            p.Start()
            p.BeginErrorReadLine()
            '  Get the output stream of the application
            ' You can read this stream directly via p.StandardOutput.BaseStream to capture the binary data to a memory stream
            ' For displaying text you can obtain a nice StreamReader by reading p.StandardOutput 
            While Not p.HasExited OrElse Not p.StandardOutput.EndOfStream

                ' ReadLine blocks until the tool writes a full line and returns Nothing once the
                ' output stream ends.
                Dim s As String = p.StandardOutput.ReadLine()
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(150)
                System.Windows.Forms.Application.DoEvents()
                '-------------------------------------------------------------
                ' Here we look for a mark in the text that will inform us of the copy file
                If s IsNot Nothing AndAlso (s.Contains("New File") Or s.Contains("Newer")) Then
                    Try
                        ' Everything from character 26 onward is taken as the file name; a shorter
                        ' line throws and is skipped by the empty Catch.
                        CurrentFileBeingCopied = s.Substring(26)
                        ' Handlers run synchronously on the runner's background thread, not the UI
                        ' thread.
                        RaiseEvent CurrentFileCopying(CurrentFileBeingCopied)
                        Application.DoEvents()
                    Catch ex As Exception
                    End Try
                End If
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(150)
                System.Windows.Forms.Application.DoEvents()

            End While
            p.Close()
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  MKVmerge " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Public Async Function RunExeAndWaitWithOutput(ByVal pExePathAndName As String, ByVal pCommandLineArgs As String) As Task(Of Boolean)
        ' LongRunning hints that this body gets its own thread, so the blocking reads and sleeps
        ' below do not hold the caller's thread.
        Dim t2 As New Task(Sub() RunExeBGAndGetOutput(pExePathAndName, pCommandLineArgs), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        t2.Start()
        Await t2
        ' Always True; failures inside the runner are shown in a message box, not returned.
        Return True
    End Function
End Class
