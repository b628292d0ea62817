' Builds an encoder job file from a text template by replacing placeholders with values from a
' clsDEEPproperties object. CreateDEEXMLfile deletes any earlier job of the same name and
' normalises the end time through ValidatesEndTime. It then copies the template line by line into
' the new file, escaping file names and paths with XmlText. Failures are shown in a message box
' and reach the caller only as an empty return string, never as an exception.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors

Module modEncoding

    ''' <summary>
    ''' Fills the template line by line and writes the job to Temp\EVDETRA under the input's name
    ''' with .xml, so "song.wav" becomes "song.xml". Returns the job path, or "" after showing an
    ''' error.
    ''' </summary>
    Public Function CreateDEEXMLfile(ppTemplateFile As String, pDDEProperrties As clsDEEPproperties) As String
        Dim lInputFileInfo As FileInfo = New FileInfo(pDDEProperrties.INPUTFILENAME)
        Dim lDEEXMLFileName As String = If(lInputFileInfo.Extension = "", lInputFileInfo.Name & ".xml", lInputFileInfo.Name.Replace(lInputFileInfo.Extension, ".xml"))
        Dim lDeeXMLFile As String = Path.Combine(FileIO.SpecialDirectories.Temp, "EVDETRA", lDEEXMLFileName)

        Try
            ' Deleting first matters because AppendText below appends; without it a second run
            ' would add another copy of the template after the old job.
            If File.Exists(lDeeXMLFile) Then File.Delete(lDeeXMLFile)
        Catch ex As Exception
            XtraMessageBox.Show("Error creating file: " & lDeeXMLFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

        ' The end time is normalised once, before the loop; an unrecognised format gives "" and
        ' that empty text is what replaces [ENDTIME].
        Dim lEndTime As String = ValidatesEndTime(pDDEProperrties.ENDTIME)

        Try
            Using lDeeXMLStream As StreamWriter = File.AppendText(lDeeXMLFile)
                If Not File.Exists(lDeeXMLFile) Then
                    XtraMessageBox.Show("Error creating file: " & lDeeXMLFile, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return ""
                End If

                Using lTemplateFileReader As New StreamReader(ppTemplateFile, System.Text.Encoding.UTF8)
                    ' Peek returns -1 only at end of stream, so the loop runs once for each
                    ' template line, empty lines included.
                    While lTemplateFileReader.Peek() >= 0
                        Dim lLine As String = lTemplateFileReader.ReadLine
                        ' Only the first matching branch applies to a line, so if a template line
                        ' holds two placeholders, only the one earlier in this order is replaced.
                        If lLine.Contains("[INPUTFILENAME]") Then
                            lLine = lLine.Replace("[INPUTFILENAME]", XmlText(pDDEProperrties.INPUTFILENAME))
                        ElseIf lLine.Contains("[INPUTPATH]") Then
                            lLine = lLine.Replace("[INPUTPATH]", XmlText(pDDEProperrties.INPUTPATH))
                        ElseIf lLine.Contains("[FRAMERATE]") Then
                            lLine = lLine.Replace("[FRAMERATE]", pDDEProperrties.FRAMERATE)
                        ElseIf lLine.Contains("<optimize_data_rate>") Then
                            ' Unlike the bracketed placeholders, this matches the literal element
                            ' text and swaps a false default for the lower-cased property, so
                            ' "True" gives <optimize_data_rate>true.
                            lLine = lLine.Replace("<optimize_data_rate>false", "<optimize_data_rate>" & pDDEProperrties.OpimisedDATARATE.ToLower)
                        ElseIf lLine.Contains("[DATARATE]") Then
                            lLine = lLine.Replace("[DATARATE]", pDDEProperrties.DATARATE)
                        ElseIf lLine.Contains("[ENCODEFORMAT]") Then
                            lLine = lLine.Replace("[ENCODEFORMAT]", pDDEProperrties.ENCODEFORMAT)
                        ElseIf lLine.Contains("[ENDTIME]") Then
                            lLine = lLine.Replace("[ENDTIME]", lEndTime)
                        ElseIf lLine.Contains("<prepend_silence_duration>" & "0.0" & "<") Then
                            lLine = lLine.Replace("<prepend_silence_duration>" & "0.0", "<prepend_silence_duration>" & pDDEProperrties.PREPEND)
                        ElseIf lLine.Contains("[DRCPROFILE]") Then
                            lLine = lLine.Replace("[DRCPROFILE]", pDDEProperrties.DRCPROFILE)
                        ElseIf lLine.Contains("[CHANNELS]") Then
                            ' The channel count is always written as 16, whatever the properties
                            ' hold.
                            lLine = lLine.Replace("[CHANNELS]", "16")
                        ElseIf lLine.Contains("[DIALNORM]") Then
                            lLine = lLine.Replace("[DIALNORM]", pDDEProperrties.DIALNORM)
                        ElseIf lLine.Contains("[OUTPUTFILENAME]") Then
                            lLine = lLine.Replace("[OUTPUTFILENAME]", XmlText(pDDEProperrties.OUTPUTFILENAME))
                        ElseIf lLine.Contains("[OUTPUTPATH]") Then
                            lLine = lLine.Replace("[OUTPUTPATH]", XmlText(pDDEProperrties.OUTPUTPATH))
                        ElseIf lLine.Contains("[TEMPPATH]") Then
                            lLine = lLine.Replace("[TEMPPATH]", XmlText(pDDEProperrties.TEMPPATH))
                        End If
                        ' Every line is written, changed or not, so the template's layout and
                        ' order carry over to the job file unchanged.
                        lDeeXMLStream.WriteLine(lLine)
                    End While
                End Using
            End Using
            Return lDeeXMLFile

        Catch ex As Exception
            XtraMessageBox.Show("Error creating file: " & lDeeXMLFile & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' The text with &amp;, &lt; and &gt; written as XML entities, for a file name or quoted folder
    ''' inside a job element.
    ''' </summary>
    Friend Function XmlText(pText As String) As String
        ' The ampersand must be replaced first, or the & of &lt; would become &amp;lt;. Example:
        ' "A&B<1>" becomes "A&amp;B&lt;1&gt;".
        Return pText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ''' <summary>
    ''' Gives an end time as four colon-separated fields, treating dots as colons and keeping only
    ''' the first two characters of the last field. Example: "10:20:30" has three parts and becomes
    ''' "00:10:20:30", while "01:02:03.456" has four parts and becomes "01:02:03:45". Any other
    ''' number of parts returns "".
    ''' </summary>
    Private Function ValidatesEndTime(pTimeString As String) As String

        Try
            Dim lTimeSplit = pTimeString.Replace(".", ":").Split(":")
            If UBound(lTimeSplit) = 2 Then
                ' hh:mm:ss
                Return "00:" & lTimeSplit(0) & ":" & lTimeSplit(1) & ":" & lTimeSplit(2).Substring(0, 2)

            ElseIf UBound(lTimeSplit) = 3 Then
                ' hh:mm:ss:FF
                Return lTimeSplit(0) & ":" & lTimeSplit(1) & ":" & lTimeSplit(2) & ":" & lTimeSplit(3).Substring(0, 2)
            End If
        Catch ex As Exception
            ' Reached, for example, when the last field has one character and Substring throws;
            ' the caller still receives "" after the message.
            XtraMessageBox.Show("Error in ValidatesEndTime:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return ""

    End Function


End Module
