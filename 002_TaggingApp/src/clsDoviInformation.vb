' Finds the Dolby Vision profile and enhancement-layer type of a video file and returns it as a
' short label such as "P8" or "P7 FEL", or an empty string. GetGetDoviInformation drives the steps
' in order: it pipes the video through ffmpeg into dovi_tool to write an RPU .bin file in the
' conversion temp folder, runs dovi_tool info on that file, and parses the text it prints. Each
' step that runs an external program catches its own errors and shows a message box, so failures
' reach the caller only as an empty result.
Imports DevExpress.XtraEditors

Public Class clsDoviInformation
    Private _WorkingFolder As String = ""

    Public Function GetGetDoviInformation(pInputFile As String) As String
        Dim lRPU_BinFileName As String = ""
        Dim lOutput As String = ""


        Dim lFile As New IO.FileInfo(pInputFile)
        _WorkingFolder = lFile.DirectoryName

        ' The .bin file takes the input's file name with its extension swapped, e.g. "movie.mkv"
        ' becomes "movie.bin" in the temp folder.
        lRPU_BinFileName = IO.Path.Combine(modUtils.GetConversionTempFolder, lFile.Name.Replace(lFile.Extension, ".bin"))

        Try
            ' Removes any .bin file left by an earlier run, so the existence check after
            ' extraction shows only what this run produced; a failed delete is ignored.
            If IO.File.Exists(lRPU_BinFileName) Then IO.File.Delete(lRPU_BinFileName)
        Catch ex As Exception

        End Try

        If Not IO.File.Exists(pInputFile) Then
            Return ""
        Else
            ExtractRPUData(pInputFile, lRPU_BinFileName)
            ' No .bin file means ffmpeg or dovi_tool failed or found no RPU data, so no label can
            ' be built.
            If IO.File.Exists(lRPU_BinFileName) = False Then Return ""

            lOutput = RunDovToolsAndGeOutput(lRPU_BinFileName)
            If lOutput <> "" Then
                ' On success the .bin file stays in the temp folder; it is deleted only when
                ' dovi_tool info printed nothing.
                Return GetDoviDoviTypes(lOutput)
            Else
                Try
                    IO.File.Delete(lRPU_BinFileName)
                Catch ex As Exception

                End Try
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Streams the input through two processes: ffmpeg copies the video without re-encoding ("-c:v
    ''' copy"), stops after the first second ("-to 1"), and writes a raw HEVC stream to stdout
    ''' ("-"), which is fed to the stdin of dovi_tool extract-rpu, and that writes the .bin file.
    ''' </summary>
    Private Sub ExtractRPUData(pInputFile As String, pRPU_BinFileName As String)
        Dim lApp As String = "dovi_tool.exe"

        Try
            Dim pFfmpeg As New ProcessStartInfo("ffmpeg.exe") With {.CreateNoWindow = False, .UseShellExecute = False, _
                .WindowStyle = ProcessWindowStyle.Hidden, .WorkingDirectory = AppContext.BaseDirectory, .RedirectStandardOutput = True}
            For Each lItem As String In {"-i", pInputFile, "-c:v", "copy", "-to", "1", "-f", "hevc", "-y", "-"}
                pFfmpeg.ArgumentList.Add(lItem)
            Next

            Dim pDovi As New ProcessStartInfo(lApp) With {.CreateNoWindow = False, .UseShellExecute = False, _
                .WindowStyle = ProcessWindowStyle.Hidden, .WorkingDirectory = AppContext.BaseDirectory, .RedirectStandardInput = True}
            For Each lItem As String In {"extract-rpu", "-", "-o", pRPU_BinFileName}
                pDovi.ArgumentList.Add(lItem)
            Next

            Using lFfmpegProcess As New Process(), lDoviProcess As New Process()
                lFfmpegProcess.StartInfo = pFfmpeg
                lDoviProcess.StartInfo = pDovi
                lFfmpegProcess.Start()
                lDoviProcess.Start()

                Try
                    ' Pumps ffmpeg's stdout into dovi_tool's stdin on this thread until ffmpeg
                    ' closes its output; an IOException, such as dovi_tool closing the pipe early,
                    ' is ignored so both processes can still be waited on.
                    lFfmpegProcess.StandardOutput.BaseStream.CopyTo(lDoviProcess.StandardInput.BaseStream)
                Catch ex As IO.IOException

                End Try

                Try
                    ' Closing stdin tells dovi_tool that input has ended; without it dovi_tool
                    ' would keep waiting and WaitForExit would not return.
                    lDoviProcess.StandardInput.Close()
                Catch ex As IO.IOException

                End Try

                lFfmpegProcess.WaitForExit()
                lDoviProcess.WaitForExit()
            End Using

            Application.DoEvents()
        Catch ex As Exception
            ' The message always names ffmpeg.exe, even when dovi_tool is the process that failed.
            XtraMessageBox.Show("Error running external program: " & "ffmpeg.exe" & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs dovi_tool info on the .bin file and returns its whole stdout as UTF-8 text, or "" on
    ''' error. The path is quoted so spaces survive. BeginErrorReadLine drains stderr in the
    ''' background with no handler, so that output is discarded.
    ''' </summary>
    Private Function RunDovToolsAndGeOutput(pRPU_BinFileName As String) As String
        Dim lOutput As String = ""

        Try
            Dim p As New ProcessStartInfo()
            p.FileName = "dovi_tool.exe"
            p.Arguments = "info -i """ & pRPU_BinFileName & """ -f 0"
            p.CreateNoWindow = True
            p.WindowStyle = ProcessWindowStyle.Hidden
            p.WorkingDirectory = AppContext.BaseDirectory
            p.RedirectStandardOutput = True
            p.RedirectStandardError = True
            p.StandardOutputEncoding = Text.Encoding.UTF8

            Using Process As New Process()
                Process.StartInfo = p
                Process.Start()
                Process.BeginErrorReadLine()
                lOutput = Process.StandardOutput.ReadToEnd
                Process.WaitForExit()
            End Using

            Application.DoEvents()
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: " & "dovi_tool.exe" & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

        Return lOutput
    End Function

    ''' <summary>
    ''' Scans lines until it finds an el_type line. A "dovi_profile" line such as "dovi_profile": 8,
    ''' is split at the first colon, trimmed and stripped of commas to give "8", then "P8". A
    ''' following el_type line containing MEL or FEL appends that tag, so the result is "P8 FEL".
    ''' MEL is tested before FEL. A profile line with no colon throws and is caught.
    ''' </summary>
    Private Function GetDoviDoviTypes(pOutput As String) As String
        Dim lDoviInformation As String = ""

        Try
            If pOutput <> "" Then
                Dim lLine As String
                Using rdr As New IO.StringReader(pOutput)
                    Do While rdr.Peek <> -1

                        lLine = rdr.ReadLine.ToString.Trim

                        If lLine.Contains("dovi_profile") Then

                            lDoviInformation = lLine.Split(":")(1).Trim.Replace(",", "")
                            If lDoviInformation <> "" Then lDoviInformation = "P" & lDoviInformation

                        ElseIf lLine.Contains("el_type") And lLine.Contains("MEL") Then
                            lDoviInformation &= " MEL"
                            Exit Do
                        ElseIf lLine.Contains("el_type") And lLine.Contains("FEL") Then
                            lDoviInformation &= " FEL"
                            Exit Do
                        End If
                    Loop
                End Using
                Return lDoviInformation.Trim
            End If

        Catch ex As Exception
            XtraMessageBox.Show("Error in GetDoviDoviTypes: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached for empty output or after a caught exception, returning whatever was built so
        ' far.
        Return lDoviInformation
    End Function
End Class
