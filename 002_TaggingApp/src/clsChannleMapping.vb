' Builds ffmpeg command-line arguments that split a multichannel audio file into one WAV per
' channel, or join per-channel files back into one file. The constructor fills a table of named
' speaker layouts, each with its ordered channel labels. For a split, ffprobe (run from the
' application folder) reports the file's layout name, and the class-level _ChannelMapName field
' carries that text from RunExeAndGetOutput back to GetFFmpegSplitArguments. If ffprobe gives
' nothing usable, a layout is chosen by channel count instead. Merging uses a separate per-layout
' table of ffmpeg filter strings and does not use the layout table.
Imports System.IO
Imports DevExpress.XtraEditors

Public Class clsChannleMapping
    ''' <summary>
    ''' Scratch value shared across calls: it is reset, then filled with raw ffprobe output by
    ''' RunExeAndGetOutput, then cleaned or replaced inside GetFFmpegSplitArguments.
    ''' </summary>
    Private _ChannelMapName As String = ""
    ''' <summary>
    ''' Keyed by layout name. Each key equals its ChannelMap.Name, which is why
    ''' FindChannleMapFromNoOfChannels can return names usable as keys here.
    ''' </summary>
    Private ChannelMappingDict As Dictionary(Of String, ChannelMap) =
        New Dictionary(Of String, ChannelMap)

    ''' <summary>
    ''' Code that indexes ChannelNames from 0 to NoOfChannels - 1 relies on NoOfChannels matching
    ''' the list length; every entry added in the constructor keeps them equal.
    ''' </summary>
    Public Structure ChannelMap
        Friend NoOfChannels As Integer
        Friend Name As String
        Friend ChannelNames As List(Of String)

        Public Sub New(pNoOfChannels As Integer, pName As String, pChannelNames As List(Of String))
            NoOfChannels = pNoOfChannels
            Name = pName
            ChannelNames = pChannelNames
        End Sub
    End Structure

    ''' <summary>
    ''' Channel lists are in the order the split filter emits them, and that order sets which pad
    ''' each output file gets.
    ''' </summary>
    Public Sub New()
        ChannelMappingDict.Add("mono", New ChannelMap(1, "mono", New List(Of String)({"FC"})))
        ChannelMappingDict.Add("stereo", New ChannelMap(2, "stereo", New List(Of String)({"FL", "FR"})))
        ChannelMappingDict.Add("3.0", New ChannelMap(3, "3.0", New List(Of String)({"FL", "FR", "FC"})))
        ChannelMappingDict.Add("3.0(back)", New ChannelMap(3, "3.0(back)", New List(Of String)({"FL", "FR", "BC"})))
        ChannelMappingDict.Add("quad", New ChannelMap(4, "quad", New List(Of String)({"FL", "FR", "BL", "BR"})))
        ChannelMappingDict.Add("quad(side)", New ChannelMap(4, "quad(side)", New List(Of String)({"FL", "FR", "SL", "SR"})))
        ChannelMappingDict.Add("5.0", New ChannelMap(5, "5.0", New List(Of String)({"FL", "FR", "FC", "BL", "BR"})))
        ChannelMappingDict.Add("5.0(side)", New ChannelMap(5, "5.0(side)", New List(Of String)({"FL", "FR", "FC", "SL", "SR"})))
        ChannelMappingDict.Add("5.1", New ChannelMap(6, "5.1", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR"})))
        ChannelMappingDict.Add("5.1(side)", New ChannelMap(6, "5.1(side)", New List(Of String)({"FL", "FR", "FC", "LFE", "SL", "SR"})))
        ChannelMappingDict.Add("7.0", New ChannelMap(7, "7.0", New List(Of String)({"FL", "FR", "FC", "BL", "BR", "SL", "SR"})))
        ChannelMappingDict.Add("7.1", New ChannelMap(8, "7.1", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR"})))
        ChannelMappingDict.Add("5.1.2", New ChannelMap(8, "5.1.2", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR"})))
        ChannelMappingDict.Add("5.1.4", New ChannelMap(10, "5.1.4", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "TFL", "TFR", "TBL", "TBR"})))
        ChannelMappingDict.Add("7.1.4", New ChannelMap(12, "7.1.4", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "TFL", "TFR", "TBL", "TBR"})))
        ChannelMappingDict.Add("9.1.4", New ChannelMap(14, "9.1.4", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TBL", "TBR"})))
        ChannelMappingDict.Add("9.1.6", New ChannelMap(16, "9.1.6", New List(Of String)({"FL", "FR", "FC", "LFE", "BL", "BR", "SL", "SR", "LW", "RW", "TFL", "TFR", "TCL", "TCR", "TBL", "TBR"})))
    End Sub

    ''' <summary>
    ''' A missing key returns Nothing, which for this structure means a default value: NoOfChannels
    ''' 0 and ChannelNames Nothing. Callers test ChannelNames Is Nothing to detect a miss.
    ''' </summary>
    Public Function FindChannelMapFromName(pName As String) As ChannelMap
        If ChannelMappingDict.ContainsKey(pName) Then
            Return ChannelMappingDict(pName)
        Else
            Return Nothing

        End If
    End Function

    ''' <summary>
    ''' Gives a space-separated display string, e.g. "5.1" becomes "L R C LFE Lsr Rsr"; an unknown
    ''' name gives "".
    ''' </summary>
    Public Function FindChannelMapChannelNameFromName(pName As String) As String
        Dim strTemp As String = ""
        If ChannelMappingDict.ContainsKey(pName) Then
            For Each entry In ChannelMappingDict(pName).ChannelNames
                strTemp += TranslateChannelNameToUserDefined(entry) & " "
            Next
            Return strTemp.Trim
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Collects every layout with the given count, so 8 matches both "7.1" and "5.1.2". The list
    ''' order follows the dictionary's enumeration, and callers take element 0. Returns Nothing, not
    ''' an empty list, when nothing matches.
    ''' </summary>
    Public Function FindChannleMapFromNoOfChannels(pNoOfChannels As Integer) As List(Of String)
        Dim MatchingChannelMaps As List(Of String) = New List(Of String)
        For Each entry In ChannelMappingDict
            If entry.Value.NoOfChannels = pNoOfChannels Then
                MatchingChannelMaps.Add(entry.Value.Name)
            End If
        Next
        If MatchingChannelMaps.Count > 0 Then
            Return MatchingChannelMaps
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' List form of TranslateChannelNameToUserDefined with the same mapping rules, applied item by
    ''' item in input order.
    ''' </summary>
    Public Function TranslateChannelNamesToUserDefined(pInputChannelNames As List(Of String)) As List(Of String)
        Dim strTemp As String = ""
        Dim UserChannel As List(Of String) = New List(Of String)
        For Each entry In pInputChannelNames
            strTemp = ""
            ' Replace removes every "F" in the label, so "FL" becomes "L" and "FC" becomes "C".
            ' "LFE" and top labels such as "TFL" do not start with F and fall through unchanged.
            If entry.StartsWith("F") Then
                strTemp = entry.Replace("F", "")
            ElseIf entry.StartsWith("S") Then
                ' Only SL and SR have replacements; any other S label is added as an empty string.
                If entry = "SL" Then
                    strTemp = "Lss"
                ElseIf entry = "SR" Then
                    strTemp = "Rss"
                End If
            ElseIf entry.StartsWith("B") Then
                ' "BC" (from "3.0(back)") matches neither case and is added as "".
                If entry = "BL" Then
                    strTemp = "Lsr"
                ElseIf entry = "BR" Then
                    strTemp = "Rsr"
                End If
            Else
                strTemp = entry
            End If
            UserChannel.Add(entry.Replace(entry, strTemp))
        Next
        Return UserChannel
    End Function

    ''' <summary>
    ''' Single-label mapping used for display strings and for split output file names. Examples:
    ''' "FR" to "R", "SL" to "Lss", "BR" to "Rsr", "TBL" unchanged, "BC" to "".
    ''' </summary>
    Public Function TranslateChannelNameToUserDefined(pInputChannelName As String) As String
        TranslateChannelNameToUserDefined = ""
        Dim strName As String = pInputChannelName
        If strName.StartsWith("F") Then
            TranslateChannelNameToUserDefined = strName.Replace("F", "")
        ElseIf strName.StartsWith("S") Then
            If strName = "SL" Then
                TranslateChannelNameToUserDefined = "Lss"
            ElseIf strName = "SR" Then
                TranslateChannelNameToUserDefined = "Rss"
            End If
        ElseIf strName.StartsWith("B") Then
            If strName = "BL" Then
                TranslateChannelNameToUserDefined = "Lsr"
            ElseIf strName = "BR" Then
                TranslateChannelNameToUserDefined = "Rsr"
            End If
        Else
            TranslateChannelNameToUserDefined = strName
        End If

    End Function

    ''' <summary>
    ''' Returns the full ffmpeg argument string, or "" after showing a message. pChannelsToCreate is
    ''' "ALL" or a pipe-delimited list of 1-based channel numbers. pbits of 16 selects 16-bit PCM,
    ''' and any other value selects 24-bit.
    ''' </summary>
    Public Function GetFFmpegSplitArguments(pInputFileName As String, pOutputFolder As String, pFileNameNoExtension As String, pNoOfChannels As Integer, pbits As Integer, pChannelsToCreate As String) As String
        _ChannelMapName = ""
        ' The return value is ignored. The call is made for its side effect of setting
        ' _ChannelMapName.
        GetChannelMapNameFromFile(pInputFileName)

        Dim ChannelMapToUse As ChannelMap
        Dim ChannelMapname As List(Of String)

        ' Fallback by count: a 6-channel file with no reported layout gets the first name in the
        ' list for 6, either "5.1" or "5.1(side)".
        If _ChannelMapName = "" Or _ChannelMapName.StartsWith("unknown") Then
            ChannelMapname = FindChannleMapFromNoOfChannels(pNoOfChannels)
            If ChannelMapname IsNot Nothing AndAlso ChannelMapname.Count > 0 Then
                _ChannelMapName = ChannelMapname(0)
            Else
                XtraMessageBox.Show("Cannot get channel mapping for this file: " & pInputFileName)
                Return ""
            End If
        Else
            ' ffprobe's csv output ends with a line break, which must be removed before the text
            ' can be used as a dictionary key, e.g. "5.1(side)\r\n" becomes "5.1(side)".
            _ChannelMapName = _ChannelMapName.Replace(vbCrLf, "").Replace(vbLf, "").Replace(",", "")
        End If

        ' A name that is not a key yields the zero-channel default, and no command is built for
        ' it.
        ChannelMapToUse = FindChannelMapFromName(_ChannelMapName)
        If ChannelMapToUse.ChannelNames Is Nothing Then
            XtraMessageBox.Show("Cannot get channel mapping for this file: " & pInputFileName)
            Return ""
        End If


        Dim strChannelMapName As String = _ChannelMapName

        ' The layout name is passed to channelsplit as-is, so dictionary keys must be spellings
        ' ffmpeg accepts.
        Dim strFileArgument As String = "-i " & Chr(34) & pInputFileName & Chr(34) & " -map_metadata -1 -filter_complex " & Chr(34) & "channelsplit=channel_layout=" & strChannelMapName

        ' Appends one output pad label per channel, e.g. "5.1[FL][FR][FC][LFE][BL][BR]". These
        ' labels are the ones later named by -map.
        For i = 0 To ChannelMapToUse.NoOfChannels - 1
            strFileArgument += "[" & ChannelMapToUse.ChannelNames(i) & "]"
        Next
        strFileArgument += Chr(34)
        Dim ArgumentEntry As String = ""
        Dim AllString As String = ""
        Dim strChnName As String = ""
        Dim strChannelFileName As String = ""

        Try

            For i = 0 To (ChannelMapToUse.NoOfChannels - 1)

                ' The delimiters keep "|1|" from matching inside "|11|". For example, "|1|3|" on a
                ' 5.1 map selects FL and FC.
                If pChannelsToCreate = "ALL" Or pChannelsToCreate.Contains("|" & (i + 1) & "|") Then
                    AllString += "[" & ChannelMapToUse.ChannelNames(i) & "]"
                    strChnName = TranslateChannelNameToUserDefined(ChannelMapToUse.ChannelNames(i))
                    ' The file name is the base name plus the translated label, e.g. base "song"
                    ' with BL gives "song.Lsr.wav" in the output folder.
                    strChannelFileName = IO.Path.Combine(pOutputFolder, pFileNameNoExtension & "." & strChnName & ".wav")

                    ' Any existing output of the same name is deleted while the command is built,
                    ' before ffmpeg runs. A locked file throws here and lands in the Catch below.
                    If File.Exists(strChannelFileName) Then
                        File.Delete(strChannelFileName)
                    End If
                    ' Lets the UI process pending messages between file operations.
                    Application.DoEvents()


                    ' Each selected channel adds its own codec option, -map of its pad, and quoted
                    ' output path. Unselected pads are produced by the filter but never written.
                    If pbits = 16 Then
                        ArgumentEntry += " -c:a pcm_s16le" & " -map " & Chr(34) & "[" & ChannelMapToUse.ChannelNames(i) & "]" & Chr(34) & " " & Chr(34) & strChannelFileName & Chr(34)
                    Else
                        ArgumentEntry += " -c:a pcm_s24le" & " -map " & Chr(34) & "[" & ChannelMapToUse.ChannelNames(i) & "]" & Chr(34) & " " & Chr(34) & strChannelFileName & Chr(34)
                    End If

                End If
            Next

        Catch ex As Exception
            XtraMessageBox.Show("Error in GetFFmpegSplitArguments: " & strChannelFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return ""
        End Try

        strFileArgument += ArgumentEntry
        Return strFileArgument
    End Function

    ''' <summary>
    ''' Returns the cleaned layout name. Resetting the field first means a failed ffprobe run leaves
    ''' it as "".
    ''' </summary>
    Public Function GetChannelMapNameFromFile(pFile As String) As String
        _ChannelMapName = ""

        RunExeAndGetOutput(pFile)
        Application.DoEvents()
        Return _ChannelMapName.Replace(vbCrLf, "").Replace(vbLf, "").Replace(",", "")

    End Function

    ''' <summary>
    ''' Runs ffprobe for the stream channel_layout entry in bare CSV form and stores all of stdout
    ''' in _ChannelMapName. On failure it shows a message and leaves the field unchanged.
    ''' </summary>
    Private Sub RunExeAndGetOutput(pFileName As String)
        Dim StandardOut As String = ""
        Try



            Using Proc As New Process
                With Proc
                    .StartInfo.CreateNoWindow = True ' this should hide the black command window
                    .StartInfo.UseShellExecute = False
                    .StartInfo.RedirectStandardOutput = True
                    .EnableRaisingEvents = True
                    .StartInfo.RedirectStandardError = True

                    .StartInfo.FileName = IO.Path.Combine(AppContext.BaseDirectory, "ffprobe.exe")
                    .StartInfo.Arguments = "-v error -show_entries stream=channel_layout -of csv=p=0" & " " & Chr(34) & pFileName & Chr(34)
                    .Start()
                    ' Stderr is redirected and read asynchronously so its pipe is drained while
                    ' stdout is read.
                    .BeginErrorReadLine()
                    ' Stdout is read to the end before WaitForExit, so a full output pipe cannot
                    ' block the child while this thread waits.
                    StandardOut = .StandardOutput.ReadToEnd
                    .WaitForExit()


                End With
            End Using
            _ChannelMapName = StandardOut

        Catch ex As Exception
            XtraMessageBox.Show("Error running external program: ffprobe.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Input files are joined in list order, so the list must match the layout's channel order.
    ''' Example for stereo: -i "a.wav" -i "b.wav" -filter_complex
    ''' "[0:a][1:a]join=inputs=2:channel_layout=stereo:map=0.0-FL|1.0-FR[a]" -map "[a]" "out.wav".
    ''' </summary>
    Public Function GetFFmpegMergeArguments(pInputFileNames As List(Of String), pOutputFileName As String, pChannelLayoutName As String) As String
        Dim NoOfFiles As Integer = pInputFileNames.Count
        Dim GlobalInputArgument As String = ""
        Dim ChannnelPosition As String = ""

        Dim CombinedArgument As String
        Dim FFMpegArguments As String

        ' Layouts without a merge string, such as "mono", "5.1.2" and "9.1.4", stop here with a
        ' message.
        Dim ChannelLayoutArgument As String = GetChannelLayoutArguments(pChannelLayoutName)
        If ChannelLayoutArgument = "" Then
            XtraMessageBox.Show("Cannot get channel layout for merging: " & pChannelLayoutName)
            Return ""
        End If

        Try
            Dim FileNumber As Integer = 0
            For Each entry In pInputFileNames
                GlobalInputArgument += (" -i " & Chr(34) & entry & Chr(34))
                ' Input labels count from 0 in the same order as the -i options, which is the
                ' order the join map uses.
                ChannnelPosition += "[" & FileNumber & ":a]"
                FileNumber += 1
            Next

            ' The existing output file is deleted ahead of time, so ffmpeg does not stop to ask
            ' about overwriting it.
            If File.Exists(pOutputFileName) Then
                File.Delete(pOutputFileName)
            End If

            Application.DoEvents()


        Catch ex As Exception
            XtraMessageBox.Show("Error in GetFFmpegMergeArguments: " & pOutputFileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return ""
        End Try

        ' The join input count is the number of files, while the map in ChannelLayoutArgument
        ' fixes how many inputs it names. The two must agree for the filter to be valid.
        CombinedArgument = " -filter_complex " & Chr(34) & ChannnelPosition & "join=inputs=" & NoOfFiles & ":" & ChannelLayoutArgument & Chr(34)

        '-filter_complex "[0:a][1:a][2:a][3:a][4:a]join=inputs=5:channel_layout=5.0:map=0.0-FL|1.0-FR|2.0-FC|3.0-BL|4.0-BR[a]" -map "[a]" "{outputfilename}"
        FFMpegArguments = GlobalInputArgument.Trim & CombinedArgument & " -map " & Chr(34) & "[a]" & Chr(34) & " " & Chr(34) & pOutputFileName & Chr(34)

        ' For these layouts ChannelLayoutArgument is already a complete amerge graph with its own
        ' input labels. The command is rebuilt without the join prefix or -map, relying on the
        ' graph's single output for the file.
        If pChannelLayoutName = "5.1.4" Or pChannelLayoutName = "7.1.4" Or pChannelLayoutName = "9.1.6" Then
            '-filter_complex "[0:a][1:a][2:a][3:a][4:a][5:a][6:a][7:a][8:a][9:a]amerge=inputs=10[a]" "{outputfilename}"
            FFMpegArguments = GlobalInputArgument.Trim & "  -filter_complex " & Chr(34) & ChannelLayoutArgument & Chr(34) & " " & Chr(34) & pOutputFileName & Chr(34)

        End If


        Return FFMpegArguments
    End Function

    ''' <summary>
    ''' Returns the filter text for a layout name, or "" when merging is not supported for it. The
    ''' amerge cases have fixed input counts of 10, 12 and 16.
    ''' </summary>
    Private Function GetChannelLayoutArguments(pChannelLayoutName As String) As String
        Select Case pChannelLayoutName
            Case "mono"
                Return ("")
            Case "stereo"
                Return ("channel_layout=stereo:map=0.0-FL|1.0-FR[a]")
            Case "3.0"
                Return ("channel_layout=3.0:map=0.0-FL|1.0-FR|2.0-FC[a]")
            Case "3.0(back)"
                Return ("channel_layout=3.0(back):map=0.0-FL|1.0-FR|2.0-BC[a]")
            Case "quad"
                Return ("channel_layout=quad:map=0.0-FL|1.0-FR|2.0-BL|3.0-BR[a]")
            Case "quad(side)"
                Return ("channel_layout=quad(side):map=0.0-FL|1.0-FR|2.0-SL|3.0-SR[a]")
            Case "5.0"
                Return ("channel_layout=5.0:map=0.0-FL|1.0-FR|2.0-FC|3.0-BL|4.0-BR[a]")
            Case "5.0(side)"
                Return ("channel_layout=5.0(side):map=0.0-FL|1.0-FR|2.0-FC|3.0-SL|4.0-SR[a]")
            Case "5.1"
                Return ("channel_layout=5.1:map=0.0-FL|1.0-FR|2.0-FC|3.0-LFE|4.0-BL|5.0-BR[a]")
            Case "5.1(side)"
                Return ("channel_layout=5.1(side):map=0.0-FL|1.0-FR|2.0-FC|3.0-LFE|4.0-SL|5.0-SR[a]")
            Case "7.0"
                Return ("channel_layout=7.0:map=0.0-FL|1.0-FR|2.0-FC|3.0-BL|4.0-BR|5.0-SL|6.0-SR[a]")
            Case "7.1"
                Return ("channel_layout=7.1:map=0.0-FL|1.0-FR|2.0-FC|3.0-LFE|4.0-BL|5.0-BR|6.0-SL|7.0-SR[a]")
            Case "5.1.4"
                Return ("[0:a][1:a][2:a][3:a][4:a][5:a][6:a][7:a][8:a][9:a]amerge=inputs=10[a]")
            Case "7.1.4"
                Return ("[0:a][1:a][2:a][3:a][4:a][5:a][6:a][7:a][8:a][9:a][10:a][11:a]amerge=inputs=12[a]")
            Case "9.1.6"
                Return ("[0:a][1:a][2:a][3:a][4:a][5:a][6:a][7:a][8:a][9:a][10:a][11:a][12:a][13:a][14:a][15:a]amerge=inputs=16[a]")
            Case Else
                Return ""
        End Select

    End Function
End Class
