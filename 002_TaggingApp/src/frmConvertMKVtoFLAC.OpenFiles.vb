' Handles the form's open-file button: it lets the user pick one or more Matroska or audio files,
' checks each input type against the chosen output format, and passes the work to the form's
' conversion routines. A multi-file selection is checked file by file, confirmed once, and
' converted as a batch through ProcessMultipleFileConversions, with the Stop button enabled only
' while that runs. A single file instead goes through a ConversionConfirmation dialog and then
' ProcessInputFile. Shared form state (_OutputMode, _ImportFile, _InputFileExtension and
' mCancelProcessing) links this handler to those routines.
Imports System.Diagnostics.Eventing
Imports System.Diagnostics.Metrics
Imports System.IO
Imports DevExpress.XtraEditors
Imports Hqub.MusicBrainz.API.Entities
Imports VelsaVo
Imports Padding = DevExpress.XtraPrinting.Padding
Partial Public Class frmConvertMKVtoFLAC
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Sub btnOpenMKVFile_Click(sender As Object, e As EventArgs) Handles btnOpenMKVFile.Click
        ' The output format is read once here, so every check and the conversion run use the same
        ' value even if the combo box changes later.
        _OutputMode = cboOutputFormat.Text.Trim
        ' Reset so that a previous run's MPEG-H state cannot suppress the completion message at
        ' the end of a batch.
        _SourceIsMPEGH = False
        ' Clears the previous selection's grid rows and file list so a new pick starts empty.
        If mdtFiles.Rows.Count > 0 Then
            mdtFiles.Rows.Clear()
            _MatroskaFilesList.Clear()
        End If
        Try
            ' Cleared first so that a cancelled dialog leaves it empty, and the check after the
            ' Try then exits without converting.
            _ImportFile = ""
            _LastFolderSelected = GetInitialDirectory(_LastFolderSelected)
            If _LastFolderSelected <> "" Then
                XtraOpenMKVFile.InitialDirectory = _LastFolderSelected
            End If
            XtraOpenMKVFile.Multiselect = True
            XtraOpenMKVFile.Title = "Please select your MKV/MKA file(s) to split into Audio files or Multiple MKV/MKA/M4A/FLAC/WAV files to convert to other audio file types"
            XtraOpenMKVFile.Filter = "Matroska & Audio Files (*.MKV;*.MKA;*.MP4;*.M4A;*.MLP;*.FLAC;*.WAV|*.mkv;*.mka;*.mp4;*.m4a;*.mlp;*.flac;*.wav"
            Dim result As DialogResult = XtraOpenMKVFile.ShowDialog()
            ' Test result.
            If result = DialogResult.OK Then ' Test result.
                ' FileName holds the first selected file, and its extension drives the single-file
                ' checks below.
                If XtraOpenMKVFile.FileName <> "" Then
                    _ImportFile = XtraOpenMKVFile.FileName
                    Dim mMKVFile As New FileInfo(_ImportFile)
                    _InputFileExtension = mMKVFile.Extension
                End If
                If (_InputFileExtension.ToLower.Contains(".m4a") And _OutputMode.ToLower = ".mkv") Then
                    XtraMessageBox.Show("MMH cannot convert .m4a files to mkv", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If (_InputFileExtension.ToLower.Contains(".mlp") And (_OutputMode.ToLower <> "mkv" And _OutputMode.ToLower <> "mka" And _OutputMode.ToLower <> "m4a" And _OutputMode.ToLower <> "mp4")) Then
                    XtraMessageBox.Show("MMH can only convert .mlp files to mkv, mka, m4a or mp4", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' With several files, each one is checked here and the single-file confirmation is
                ' bypassed; this block always exits the handler.
                If XtraOpenMKVFile.FileNames.Count > 1 Then
                    Dim NoOfAudioFiles As Integer = 0
                    For x As Integer = 0 To XtraOpenMKVFile.FileNames.Count - 1
                        Dim mMKVFile As New FileInfo(XtraOpenMKVFile.FileNames(x))
                        _InputFileExtension = mMKVFile.Extension.ToLower
                        ' Only files with these extensions are checked and counted; any other
                        ' selected file is skipped without a message.
                        If _InputFileExtension = ".mkv" Or _InputFileExtension = ".mka" Or _InputFileExtension = ".m4a" Or
                           _InputFileExtension = ".mlp" Or _InputFileExtension = ".cue" Or _InputFileExtension = ".flac" Or _InputFileExtension = ".wav" Then
                            If (_InputFileExtension.ToLower.Contains(".m4a") And _OutputMode.ToLower = ".mkv") Then
                                XtraMessageBox.Show("MMH cannot convert .m4a files to mkv", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            ' Blocks conversion to the same format: with output "flac" and input
                            ' ".flac", the check matches because ".flac" contains "flac".
                            If (_InputFileExtension.ToLower.Contains(_OutputMode.ToLower)) Then
                                XtraMessageBox.Show("MMH cannot convert input files to same Output type", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            If (_InputFileExtension.ToLower.Contains(".mlp") And (_OutputMode.ToLower <> "mkv" And _OutputMode.ToLower <> "mka" And _OutputMode.ToLower <> "m4a" And _OutputMode.ToLower <> "mp4")) Then
                                XtraMessageBox.Show("MMH can only convert .mlp files to mkv, mka, m4a or mp4", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            NoOfAudioFiles = NoOfAudioFiles + 1
                        End If
                    Next
                    ' No convertible file was picked, so the handler stops without prompting.
                    If NoOfAudioFiles = 0 Then
                        Exit Sub
                    End If
                    Dim Msg As String = "You have selected more than one file. Do you want to convert each file to " & _OutputMode
                    ' _InputFileExtension now holds the last file's extension, so only that file
                    ' decides the wording; for a.flac then b.mkv, the chapters question is asked.
                    If _InputFileExtension = ".mkv" Then
                        Msg = Msg & ", without splitting each into Chapters?"
                    Else
                        Msg = Msg & "?"
                    End If
                    Dim messageBoxResult As DialogResult
                    messageBoxResult = XtraMessageBox.Show(Msg, "Question", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If messageBoxResult = DialogResult.Yes Then
                        Dim FilesSelected As Integer = XtraOpenMKVFile.FileNames.Count
                        ' Stores the number of selected files, not chapters, in the chapter-count
                        ' field for the batch run.
                        mNoOfChaptersInMKV = FilesSelected
                        btnStop.Enabled = True
                        Try
                            ' The whole FileNames array is passed, including any files the
                            ' extension filter above skipped.
                            Await ProcessMultipleFileConversions(XtraOpenMKVFile.FileNames)
                            ' Cancellation is read from the form's flag after the batch returns;
                            ' an MPEG-H source gets no completion message.
                            If mCancelProcessing = True Then
                                ShowAutoCloseMessageBox("Cancelled by User", 5000)
                            ElseIf (_SourceIsMPEGH = False) Then
                                ShowAutoCloseMessageBox("Completed Conversion", 5000)
                            End If
                        Finally
                            ' Placed in Finally so the controls come back and Stop is disabled
                            ' even if the batch throws; the exception then reaches the outer
                            ' Catch.
                            EnableDisableControls()
                            btnStop.Enabled = False
                        End Try
                    ElseIf _InputFileExtension = ".mkv" Then
                        ' Declining a batch whose last file is an MKV explains that chapter
                        ' splitting needs one file at a time.
                        XtraMessageBox.Show("Cannot process multiple MKVs unless you do so without spliting into chapters. To Split please do only 1 at a time", "Important", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            ' Any failure in the dialog, the checks or the batch conversion is reported here, and
            ' the handler stops.
            XtraMessageBox.Show("Import Error. Opening file:  " & ex.Message)
            Exit Sub
        End Try
        If _ImportFile = "" Then

            Exit Sub
        End If
        ' The confirmation dialog is built with the chosen output format; only OK starts the
        ' single-file conversion.
        Dim xtraConversionConfirmation As ConversionConfirmation = New ConversionConfirmation(_OutputMode)
        Dim confirmResult As DialogResult

        confirmResult = XtraDialog.Show(xtraConversionConfirmation, "Confirm Conversion", MessageBoxButtons.OKCancel)

        ' If the OK button was clicked,
        ' then convert the Matroska file
        If confirmResult = DialogResult.OK Then
            Await ProcessInputFile(_ImportFile)
        End If

    End Sub
End Class
