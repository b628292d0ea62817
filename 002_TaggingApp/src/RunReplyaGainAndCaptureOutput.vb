' Runs an external program to completion, then parses the ReplayGain.txt report in the chosen
' folder into a list of ReplayGainFileInfo entries. Each bracketed header line opens a new entry,
' and a [COLLECTION] line opens an ALBUM entry. A later line containing "LUFS /" fills in that
' entry's loudness text and adds it to the list. ProgressChanged fires for each file header and
' FolderAnalyzed fires once with the finished list; failures show as message boxes, not
' exceptions.
Imports DevExpress.XtraEditors
Imports System.IO

Class RunReplyaGainAndCaptureOutput
    Public Event ProgressChanged(pProgress As String)
    Public Event FolderAnalyzed(pFolderReplayGainInfo As List(Of ReplayGainFileInfo))

    ''' <summary>
    ''' The report is read from pSelectedFolder only after the process exits, so the arguments must
    ''' make the program write ReplayGain.txt there.
    ''' </summary>
    Public Sub RunExeBGAndGetOutput(pExePathAndName As String, pCommandLineArgs As String, pSelectedFolder As String)
        Try
            ' Start the process by specifying the path of the executable file and command-line arguments
            Dim mProcessStartInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            mProcessStartInfo.CreateNoWindow = True
            mProcessStartInfo.UseShellExecute = False

            Using mProcess As New System.Diagnostics.Process()
                mProcess.StartInfo = mProcessStartInfo
                mProcess.Start()
                ' Blocks the calling thread until the program ends; no output is redirected from
                ' the process.
                mProcess.WaitForExit()
            End Using
            Application.DoEvents()
            Threading.Thread.Sleep(10)
            Application.DoEvents()
            GetReplayGainDataFromFile(pSelectedFolder)
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  " & "BS1770gain " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub GetReplayGainDataFromFile(pSelectedFolder As String)
        Dim sLine As String
        Dim oReplayGainFileInfo As ReplayGainFileInfo
        Dim aFiles As New List(Of ReplayGainFileInfo)
        Dim sa() As String
        Dim sFileNameInfo As String
        Dim bDataCollected As Boolean = False

        ' Without the report the method returns early and FolderAnalyzed is never raised.
        If Not File.Exists(Path.Combine(pSelectedFolder, "ReplayGain.txt")) Then
            XtraMessageBox.Show("Error: ReplayGain Tag File not found")
            Exit Sub
        End If
        Try
            Using sr As New StreamReader(Path.Combine(pSelectedFolder, "ReplayGain.txt"))
                ' Peek returns -1 at end of stream, so the loop also ends if no "done." line
                ' appears.
                Do While sr.Peek() >= 0
                    sLine = sr.ReadLine().Trim
                    If sLine.StartsWith("[") And Not sLine.Contains("[COLLECTION]") Then
                        Try
                            oReplayGainFileInfo = New ReplayGainFileInfo  'New Object for each LINE

                            ' For "[3] song.flac" this gives "[3" as the progress text and
                            ' "song.flac" as the file name; a header without ']' throws on sa(1),
                            ' the empty Catch swallows it, and the new entry keeps no file name.
                            sa = sLine.Split("]")

                            sFileNameInfo = sa(0).Trim
                            oReplayGainFileInfo.FileNameInfo = sa(1).Trim
                            bDataCollected = False
                            Application.DoEvents()
                            RaiseEvent ProgressChanged(sFileNameInfo)
                        Catch ex As Exception

                        End Try
                    ElseIf sLine.Contains("[COLLECTION]") Then

                        oReplayGainFileInfo = New ReplayGainFileInfo  'New Object for each LINE
                        oReplayGainFileInfo.FileNameInfo = "ALBUM"
                        bDataCollected = False
                    Else
                        ' A loudness line before any header hits a null entry and the exception is
                        ' swallowed; lines without "LUFS /" are ignored.
                        If sLine.Contains("LUFS /") Then
                            Try
                                oReplayGainFileInfo.ReplayGainInfo = sLine.Trim
                                bDataCollected = True
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' Checked after the line has been handled, so reading stops at the first
                    ' "done." in any letter case.
                    If sLine.ToLower = "done." Then
                        Exit Do
                    End If


                    Try
                        ' An entry is added only right after its LUFS line, so headers with no
                        ' loudness line never reach the list; a further LUFS line adds the same
                        ' entry again.
                        If Not oReplayGainFileInfo Is Nothing Then  'Ignore LoudnessRange: and myFileTitle:
                            If bDataCollected Then
                                aFiles.Add(oReplayGainFileInfo)
                                bDataCollected = False
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    Application.DoEvents()
                Loop
                sr.Close()
            End Using
            Application.DoEvents()
            ' Raised even when nothing was collected, passing an empty list.
            RaiseEvent FolderAnalyzed(aFiles)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Catch ex As Exception
            XtraMessageBox.Show("ReplayGain File Error:  " & ex.Message)
        End Try
    End Sub

End Class
