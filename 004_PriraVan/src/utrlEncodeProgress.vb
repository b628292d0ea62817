''' <summary>
''' Runs one audio encode from start to finish: the Dolby encoder (dee.exe) runs against an XML job
''' built from a template, its console output is parsed into progress, and the encoded file is then
''' repackaged into MKV, MP4 and/or M4A copies. A caller first calls EncoderSettings, which picks
''' the template and encoded extension and marks the data valid. The caller then calls
''' EncoderOutputFiles, which sets the folder, prefix and requested containers, and then awaits
''' RunEncoding. RunEncoding runs the encoder on a long-running task, deletes its side files, then
''' hands the encoded file to ConvertFileProcess, which calls ffmpeg.exe and MP4Box.exe from the
''' application folder. Progress flows from the encoder's output-reading thread through the private
''' UpdateProgressBar event, which moves the bar on the UI thread and, on every third value,
''' publishes Progress and raises ProgressUpdate.
''' </summary>
Public Class utrlEncodeProgress

    ''' <summary>
    ''' Source file named by the caller; its name and extension, not the encoded file's, drive the
    ''' output names and the .mp4 branches in ConvertFileProcess, and it is the tag source for
    ''' CopyTags.
    ''' </summary>
    Private _FileName As String = ""
    Private _DolbyEncoderFolder As String
    Private _DDEProperties As clsDEEPproperties
    Private _EncodeOuputFolder As String = ""
    ''' <summary>
    ''' Template file name looked up in the application folder; set only by EncoderSettings.
    ''' </summary>
    Private _EncoderXMLTemplate As String = ""
    ''' <summary>
    ''' Extension of the file the encoder writes; RunEncoding overwrites .ec3 with .mp4 in place, so
    ''' after an online run the field no longer holds the value EncoderSettings set.
    ''' </summary>
    Private _OutputFileType As String = ""
    ''' <summary>
    ''' Set only when EncoderSettings recognises the format; RunEncoding refuses to start while it
    ''' is False.
    ''' </summary>
    Private _EncodeDataValid As Boolean = False
    Private _OutputFilePrefix As String
    ''' <summary>
    ''' Container choices read by ConvertFileProcess; each is handled in its own Try block, so one
    ''' failing output does not stop the others.
    ''' </summary>
    Private _OutputMKV As Boolean = False
    Private _OutputM4A As Boolean = False
    Private _OutputMP4 As Boolean = False

    ''' <summary>
    ''' Raised from the encoder's output-reading thread and once with 100 from RunEncoding; handled
    ''' by sUpdateProgressBar.
    ''' </summary>
    Private Event UpdateProgressBar(ByVal pValue As Integer)
    Public Event ProgressUpdate()
    Private _Progress As Integer = 0
    ''' <summary>
    ''' Counts UpdateProgressBar calls since the last ProgressUpdate; it goes back to 0 on the third
    ''' call.
    ''' </summary>
    Private _ProgressCount As Integer = 0

    ''' <summary>
    ''' Last value published with ProgressUpdate, which can lag behind the value shown on the bar.
    ''' </summary>
    Public ReadOnly Property Progress() As Integer
        Get
            Return _Progress
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Maps the display name of a format, matched exactly, to its template and encoded extension,
    ''' then stores the properties. Returns an empty string on success or a message for an unknown
    ''' format; in that case the properties are not stored and the valid flag is left as it was,
    ''' though the file name, label and encoder folder are already updated.
    ''' </summary>
    Public Function EncoderSettings(pFilename As String, pDolbyEncoderFolder As String, pEncodeFormat As String, pDDEProperties As clsDEEPproperties) As String

        _FileName = pFilename
        lblFileName.Text = "File: " & pFilename
        _DolbyEncoderFolder = pDolbyEncoderFolder


        Select Case pEncodeFormat

            Case "Dolby TrueHD"
                _EncoderXMLTemplate = "dee_configTemplate.xml"
                _OutputFileType = ".mlp"

            Case "Dolby Digital Plus (Blu-ray)"
                _EncoderXMLTemplate = "dee_configTemplateDDP.xml"
                _OutputFileType = ".eb3"

            Case "Dolby Digital Plus (Online)"
                _EncoderXMLTemplate = "dee_configTemplateDDP_ec3.xml"
                _OutputFileType = ".ec3"

            Case Else
                Return "Encoding Format not supported: " & pEncodeFormat

        End Select

        _DDEProperties = pDDEProperties
        _EncodeDataValid = True
        Return ""

    End Function

    ''' <summary>
    ''' Stores folder, prefix and container flags without checking them; call before RunEncoding,
    ''' since the file lookups and ConvertFileProcess read these fields.
    ''' </summary>
    Public Sub EncoderOutputFiles(pEncodeOuputFolder As String, pOutputFilePrefix As String, pOutputMKV As Boolean, pOutputM4A As Boolean, pOutputMP4 As Boolean)
        _EncodeOuputFolder = pEncodeOuputFolder
        _OutputFilePrefix = pOutputFilePrefix
        _OutputMKV = pOutputMKV
        _OutputM4A = pOutputM4A
        _OutputMP4 = pOutputMP4
    End Sub

    ''' <summary>
    ''' Starts dee.exe from the encoder folder with no window and blocks the calling thread until it
    ''' exits, which is why RunEncoding runs it on a long-running task. Start failures are shown in
    ''' a message box and swallowed, so the caller cannot tell them from success.
    ''' </summary>
    Private Sub RunDEE(pArguments As String)

        Try

            Dim psi As New ProcessStartInfo(System.IO.Path.Combine(_DolbyEncoderFolder, "dee.exe"), pArguments)
            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.RedirectStandardError = True
            psi.RedirectStandardOutput = True

            ' Both streams are redirected and read asynchronously; the output handler runs on a
            ' thread-pool thread and feeds the progress bar.
            Using process As New Process
                process.EnableRaisingEvents = True
                AddHandler process.ErrorDataReceived, AddressOf OnErrorReceived
                AddHandler process.OutputDataReceived, AddressOf OnDataReceived
                process.StartInfo = psi
                process.Start()
                process.BeginOutputReadLine()
                process.BeginErrorReadLine()
                ' Parameterless WaitForExit also waits for the asynchronously read streams to
                ' reach end of file, so the handlers are finished before they are removed.
                process.WaitForExit()
                RemoveHandler process.ErrorDataReceived, AddressOf OnErrorReceived
                RemoveHandler process.OutputDataReceived, AddressOf OnDataReceived
            End Using

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program: dee.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Error-stream lines are converted by GetString and then dropped; nothing from standard error
    ''' reaches progress or the user.
    ''' </summary>
    Private Sub OnErrorReceived(sender As Object, e As DataReceivedEventArgs)

        Dim Message As String
        Try
            Message = GetString(e.Data)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Parses encoder lines containing "Overall progress:" and raises UpdateProgressBar with the
    ''' whole-number percentage when it is below 100. Any exception, whether from conversion, a
    ''' missing line or a bad number, ends the call quietly.
    ''' </summary>
    Private Sub OnDataReceived(sender As Object, e As DataReceivedEventArgs)

        Dim Message As String
        Try
            Message = GetString(e.Data)
        Catch ex As Exception
            Exit Sub
        End Try


        Try
            If Message.Contains("Overall progress:") Then
                ' InStr is 1-based, so its result plus 17 is the 0-based index just past the
                ' 18-character label: for "Overall progress: 42.5%" InStr gives 1, StartPos is 18
                ' and the substring is "42.5%".
                Dim StartPos As Integer = InStr(Message, "Overall progress: ") + 17
                Dim ProgressText As String = Message.Substring(StartPos)
                ' Drops the last character, assuming one trailing symbol after the number: "42.5%"
                ' becomes "42.5".
                ProgressText = ProgressText.Substring(0, ProgressText.Length - 1)
                If ProgressText.Contains(".") Then
                    ' Keeps only the digits before the point: InStr finds "." at 3, Substring(0,
                    ' 2) gives "42", so the value is truncated, not rounded.
                    ProgressText = ProgressText.Substring(0, InStr(ProgressText, ".") - 1)
                    Dim Progress As Integer = CInt(ProgressText)
                    ' Values of 100 or more are held back; RunEncoding sends 100 itself once
                    ' conversion is done.
                    If Progress < 100 Then
                        RaiseEvent UpdateProgressBar(Progress)
                    End If
                Else
                    Dim Progress As Integer = CInt(ProgressText)
                    If Progress < 100 Then
                        RaiseEvent UpdateProgressBar(Progress)
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' UpdateProgressBar arrives on a non-UI thread, so the bar is changed through BeginInvoke,
    ''' which queues the change and returns without waiting.
    ''' </summary>
    Private Sub sUpdateProgressBar(ByVal pValue As Integer) Handles Me.UpdateProgressBar

        Try

            ProgressBarControl1.BeginInvoke(Sub()
                                                ProgressBarControl1.EditValue = pValue
                                            End Sub)

            ProgressBarControl1.BeginInvoke(Sub()
                                                ProgressBarControl1.Invalidate()
                                            End Sub)


            ' Publishes on the third, sixth, ninth call and so on: with values 10, 11, 12 only 12
            ' reaches Progress. The final 100 from RunEncoding is published only if it lands on
            ' such a call.
            _ProgressCount += 1
            If _ProgressCount > 2 Then
                _ProgressCount = 0
                _Progress = pValue
                RaiseEvent ProgressUpdate()
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs ffmpeg.exe from the application folder with no window and blocks until it exits; output
    ''' is not redirected and the exit code is not read. Exceptions appear in a message box and are
    ''' swallowed.
    ''' </summary>
    Private Sub RunFFmpeg(pArguments As String)

        Try

            Dim Program As String = System.IO.Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")

            Dim psi As New ProcessStartInfo(Program, pArguments)

            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.WindowStyle = ProcessWindowStyle.Hidden

            Dim process As New Process()
            process.StartInfo = psi

            Using process

                process.Start()
                process.WaitForExit()

            End Using

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program ffmpeg.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as RunFFmpeg, for MP4Box.exe in the application folder.
    ''' </summary>
    Private Sub RunMP4box(pArguments As String)

        Try

            Dim Program As String = System.IO.Path.Combine(AppContext.BaseDirectory, "MP4Box.exe")

            Dim psi As New ProcessStartInfo(Program, pArguments)

            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.WindowStyle = ProcessWindowStyle.Hidden

            Dim process As New Process()
            process.StartInfo = psi

            Using process

                process.Start()
                process.WaitForExit()

            End Using

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error running external program mb4box.exe " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub lblFileName_DoubleClick(sender As Object, e As EventArgs) Handles lblFileName.DoubleClick

    End Sub

    ''' <summary>
    ''' Returns False only when the settings are invalid or the XML job file is missing; a failed
    ''' encode or missing encoded file still returns True, just without conversion.
    ''' </summary>
    Public Async Function RunEncoding() As Task(Of Boolean)

        If _EncodeDataValid = False Then
            DevExpress.XtraEditors.XtraMessageBox.Show("The Encoder Data in invalid", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' Copy template file and modify template with data held from event
        Dim DEEXmlFilename As String = CreateDEEXMLfile(System.IO.Path.Combine(AppContext.BaseDirectory, _EncoderXMLTemplate), _DDEProperties)
        ' IO.File.Exists returns False for an empty string, so an empty name is already caught
        ' here before the next check.
        If IO.File.Exists(DEEXmlFilename) = False Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in: CreateDEEXMLfile ", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        If DEEXmlFilename = "" Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in: CreateDEEXMLfile", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' Run Dolby Encoder
        Dim Arguments As String = "--progress -x " & Chr(34) & DEEXmlFilename & Chr(34)
        ' LongRunning gives the blocking RunDEE its own thread; awaiting the task resumes on the
        ' caller's context afterwards.
        Dim lTask As New Task(Sub() Me.RunDEE(Arguments), TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask

        Await Task.Delay(50)

        ' Removes the .mlp.log and .mlp.mll files left beside the encoded output under the same
        ' prefix; failures are ignored so they never block conversion.
        Try
            If IO.File.Exists(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.log")) Then
                IO.File.Delete(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.log"))
            End If

            If IO.File.Exists(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.mll")) Then
                IO.File.Delete(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & ".mlp.mll"))
            End If
        Catch

        End Try

        ' For the online format the encoded file is looked for as prefix plus .mp4, not .ec3.
        Select Case _OutputFileType
            Case ".ec3"
                _OutputFileType = ".mp4"
        End Select


        ' Conversion and the final 100 happen only when the encoded file exists; outputs go
        ' straight into the encode folder because pDoNotAddSubFolder is True.
        If IO.File.Exists(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & _OutputFileType)) Then
            Await ConvertFileProcess(System.IO.Path.Combine(_EncodeOuputFolder, _OutputFilePrefix & _OutputFileType), _EncodeOuputFolder, True)

            Await Task.Delay(50)
            RaiseEvent UpdateProgressBar(100)
        End If


        Return True

    End Function

    ''' <summary>
    ''' Creates each requested container from the encoded file, naming outputs after the source file
    ''' in _FileName. Returns False only if the output folder or source FileInfo cannot be set up;
    ''' errors in single outputs are shown and the rest still run.
    ''' </summary>
    Private Async Function ConvertFileProcess(pFileName As String, pFolder As String, Optional pDoNotAddSubFolder As Boolean = False) As Task(Of Boolean)

        ' Path.Combine returns pFileName unchanged when it is rooted, as it is from RunEncoding; a
        ' relative name resolves under pFolder.
        Dim EncodedFilename As String = System.IO.Path.Combine(pFolder, pFileName)
        Dim OutputFolder As String = pFolder
        ' Without the flag, outputs go into an EncodedFiles subfolder of pFolder.
        If pDoNotAddSubFolder Then
            OutputFolder = pFolder
        Else
            OutputFolder = System.IO.Path.Combine(pFolder, "EncodedFiles")
        End If

        Dim OutputFile As String
        Dim OutputFileMP4 As String
        Dim OutputFileM4A As String
        Dim Arguments As String
        Dim fi As IO.FileInfo

        ' Try to create folder for output files
        Try
            If IO.Directory.Exists(OutputFolder) = False Then
                IO.Directory.CreateDirectory(OutputFolder)
            End If
            fi = New IO.FileInfo(_FileName)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating Output folder: " & OutputFolder & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


        ' Create mkv file with track 1 (only Atmos track) from encoded file
        OutputFile = System.IO.Path.Combine(OutputFolder, fi.Name.Replace(fi.Extension, ".mkv").Replace("_", " "))
        ' Names keep the source base name, swap its extension and turn underscores into spaces:
        ' source My_Track.wav gives My Track.mkv, My Track.mp4 and My Track.m4a in OutputFolder.
        OutputFileMP4 = System.IO.Path.Combine(OutputFolder, fi.Name.Replace(fi.Extension, ".mp4").Replace("_", " "))
        OutputFileM4A = System.IO.Path.Combine(OutputFolder, fi.Name.Replace(fi.Extension, ".m4a").Replace("_", " "))

        Select Case fi.Extension.ToLower
            Case ".mlp"
            Case ".mp4"
            Case ".eb3"
            Case Else
        End Select

        Try
            ' Add a small time delay to allow vbapp to do 'Do Events'
            If _OutputMKV = True Then
                If IO.File.Exists(OutputFile) Then
                    IO.File.Delete(OutputFile)
                End If
                ' The old file is deleted first so ffmpeg does not stop at its overwrite question;
                ' -c:a copy remuxes the audio without re-encoding.
                Arguments = "-i " & Chr(34) & EncodedFilename & Chr(34) & " -c:a copy " & Chr(34) & OutputFile & Chr(34)
                RunFFmpeg(Arguments)
                Await Task.Delay(50)
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating Output file: " & OutputFile & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            If _OutputMP4 = True Then
                ' This checks the source's extension, not the encoded file's: if the source path
                ' is the encoded file nothing happens, otherwise the encoded file is copied over
                ' the MP4 name.
                If fi.Extension.ToLower = ".mp4" Then
                    If fi.FullName.ToLower = EncodedFilename.ToLower Then

                        ' Do nothing; drop out of else statement
                    Else
                        If IO.File.Exists(EncodedFilename) = True Then
                            IO.File.Copy(EncodedFilename, OutputFileMP4, True)
                        End If
                    End If
                Else
                    If IO.File.Exists(OutputFileMP4) Then
                        IO.File.Delete(OutputFileMP4)
                    End If
                    ' MP4Box -add imports the encoded stream and -new writes a fresh file; tags
                    ' from the source are then copied onto it.
                    Arguments = "-add " & Chr(34) & EncodedFilename & Chr(34) & " -new " & Chr(34) & OutputFileMP4 & Chr(34)
                    RunMP4box(Arguments)
                    Await Task.Delay(50)

                    CopyTags(_FileName, OutputFileMP4, False)

                    Await Task.Delay(50)
                End If
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating Output file: " & OutputFileMP4 & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            If _OutputM4A = True Then
                ' With an .mp4 source the encoded file is copied to the M4A name; otherwise MP4Box
                ' writes a temporary MP4 that is moved onto the M4A name.
                If fi.Extension.ToLower = ".mp4" Then
                    If IO.File.Exists(OutputFileM4A) Then
                        IO.File.Delete(OutputFileM4A)
                    End If
                    If IO.File.Exists(EncodedFilename) = True Then
                        IO.File.Copy(EncodedFilename, OutputFileM4A, True)
                    End If

                    CopyTags(_FileName, OutputFileM4A, False)

                    Await Task.Delay(50)

                Else
                    If IO.File.Exists(OutputFileM4A) Then
                        IO.File.Delete(OutputFileM4A)
                    End If
                    ' The temp name comes from the MP4 output name: My Track.mp4 becomes My
                    ' Track-temp.mp4. Replace acts on every ".mp4" in the path, folder names
                    ' included.
                    Dim OutputFileM4ATemp As String = OutputFileMP4.Replace(".mp4", "-temp.mp4")
                    If IO.File.Exists(OutputFileM4ATemp) Then
                        IO.File.Delete(OutputFileM4ATemp)
                    End If
                    Arguments = "-add " & Chr(34) & EncodedFilename & Chr(34) & " -new " & Chr(34) & OutputFileM4ATemp & Chr(34)
                    RunMP4box(Arguments)
                    Await Task.Delay(50)

                    If IO.File.Exists(OutputFileM4ATemp) = True Then
                        ' The move happens only if MP4Box produced the temp file; CopyTags is
                        ' called either way.
                        FileMove(OutputFileM4ATemp, OutputFileM4A, True)
                    End If

                    CopyTags(_FileName, OutputFileM4A, False)

                    Await Task.Delay(50)
                End If
            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error creating Output file: " & OutputFileM4A & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached even when some outputs failed, since each block handles its own errors.
        Return True

    End Function

End Class
