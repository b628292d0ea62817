' Option Compare Text makes every = comparison and Select Case on strings here case-insensitive,
' though String.Replace calls stay case-sensitive. The code exports the grid to CSV, imports a CSV
' to match folders, and runs the destination side of folder copying. Export writes a header and
' then one line per grid row through UpdateCSVFolderfile, which appends to the file and quotes
' fields with CheckIfComma. Music track lists are written instead through CSVWriter. The
' destination check writes "", "Yes" or "Part" into the Copied column, which GridView1_RowStyle
' colours. The copy and check loops stop on the shared mCancelProcessing flag, which the Stop and
' Exit buttons set.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Alerter
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports File = System.IO.File
Imports FileMgmt

Partial Public Class frmFileManager
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Checks the export folder, deletes any earlier export, then writes a header and rows for the
    ''' current mMEDIATYPE_MODE. Every branch except the Music track list appends to
    ''' _CSVExportFolder\mCSVFileName.
    ''' </summary>
    Private Sub btnExportCSV_Click(sender As Object, e As EventArgs) Handles btnExportCSV.Click
        'Export the current data grid to a CSV file for the selected drive

        If _CSVExportFolder.Trim = "" Then
            XtraMessageBox.Show("No CSV Export folder set. Please use 'Preferences' to set an Export folder", "Information",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' SetPreferences is called so the folder can be set. If the folder is still blank
            ' after it returns, the export stops here.
            SetPreferences()
            If _CSVExportFolder.Trim() = "" Then Return
        End If
        Try
            If Not Directory.Exists(_CSVExportFolder) Then
                XtraMessageBox.Show("CSV Export folder does not exist. Please use 'Preferences' to set a new Export folder", "Information",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' The old export must be removed first because UpdateCSVFolderfile opens the file with
            ' File.AppendText. Otherwise the new header and rows would be added after the previous
            ' export.
            If File.Exists(Path.Combine(_CSVExportFolder, mCSVFileName)) Then
                File.Delete(Path.Combine(_CSVExportFolder, mCSVFileName))
            End If
        Catch ex As Exception
            ' A failure in Directory.Exists or File.Delete ends the export before anything is
            ' written.
            XtraMessageBox.Show("Error deleting CSV file: " & Path.Combine(_CSVExportFolder, mCSVFileName) & " " & ex.Message)
            Return
        End Try
        ' Clears the flag that ImportFromFromCSVFile sets while it is reading a file.
        mImportingCSVFile = False
        ' vExportFileName changes only in the track-list branch. It is used solely for the
        ' completion alert.
        Dim vExportFileName As String = mCSVFileName
        ' Because of Option Compare Text, "music" also selects the first case. A mode matching no
        ' case writes nothing, but the completion alert still appears.
        Select Case mMEDIATYPE_MODE
            Case "Music"
                'there are 2 sort of albums that need to be exported 
                ' 1. those where there are Tracks for the Album (present in mDt Files)
                ' 2. those where there are only the album info - no tracks
                Dim vShowTracks As Boolean = False
                ' The question is asked only when _mdtFiles has rows. Yes exports tracks, No
                ' exports albums, and Cancel ends without writing. With no track rows, the album
                ' list is exported.
                If _mdtFiles.Rows.Count > 0 Then
                    ' ask if they want Track details as content of the csv file
                    Dim vresp = XtraMessageBox.Show("The grid contains Album Tracks." & vbNewLine &
                        "Do you want to Export a Track list: 'Yes' (or 'No' to Export the Album list only)", "More Data Required",
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If vresp = DialogResult.Yes Then
                        vShowTracks = True
                    End If
                    If vresp = DialogResult.Cancel Then
                        Return
                    End If
                End If
                If vShowTracks Then
                    ' output a csv file of Tracks based on _mdtFiles
                    ' to do this memorise the filename - the write for music tracks is different to write for album tracks
                    If File.Exists(Path.Combine(_CSVExportFolder, "MusicTracklog.csv")) Then
                        File.Delete(Path.Combine(_CSVExportFolder, "MusicTracklog.csv"))
                    End If
                    vExportFileName = "MusicTracklog.csv"
                    mCSVWriter = New CSVWriter
                    If mCSVWriter.CreateNewCSVFile(_CSVExportFolder, "MusicTracklog.csv") Then
                        ' The header has nine values, the last one empty, to match the empty ninth
                        ' argument on each track line.
                        mCSVWriter.UpdateCSVfile("Album Artist", "Artist", "Album", "Title", "Year", "Codec", "Bitrate", "Full File Path", "")
                        'update each track detail as parent record (album artist, album, ...) then 
                        'the track details: artist, album, track name & path etc. 
                        Try
                            ' Walks the rows of the grid's data source rather than the view, so
                            ' sorting and filtering in the grid do not affect this list. Each
                            ' album's tracks come from the "AlbumsTracks" relation. Album Artist
                            ' and Year are taken from the parent row; the other fields come from
                            ' the track row.
                            For Each vParent As System.Data.DataRow In GridControl1.DataSource.rows
                                Dim vrowF As System.Data.DataRow() = vParent.GetChildRows("AlbumsTracks")
                                For Each child As DataRow In vrowF
                                    mCSVWriter.UpdateCSVfile(GetString(vParent("Artist")), GetString(child("Artist")), GetString(child("Album")),
                                        GetString(child("Title")), GetString(vParent("Year")), GetString(child("Codec")),
                                        GetString(child("Bitrate")), GetString(child("FileName")),
                                        "")
                                Next
                            Next
                            mCSVWriter.Close()
                        Catch ex As Exception
                            XtraMessageBox.Show("Error writing: " & Path.Combine(_CSVExportFolder, vExportFileName) & " file - " &
                                                ex.Message)
                        End Try
                    End If
                Else
                    ' The header has eleven names. Data lines are built from the grid row handles
                    ' 0 to DataRowCount-1, so they follow the view's current sort and filter.
                    ' Dates are written as yyyy-MM-dd, whatever the current culture.
                    UpdateCSVFolderfile("Artist", "Album", "Year", "Comment", "Codec", "Tracks", "Media", "Folder Name", "DateAdded", "Source", "MediaSize")
                    With GridView1
                        For i As Integer = 0 To .DataRowCount - 1
                            UpdateCSVFolderfile(.GetRowCellValue(i, "Artist").ToString, .GetRowCellValue(i, "Album").ToString,
                                                .GetRowCellValue(i, "Year").ToString, .GetRowCellValue(i, "comment").ToString,
                                                .GetRowCellValue(i, "Codec").ToString, .GetRowCellValue(i, "Tracks").ToString,
                                                .GetRowCellValue(i, "Media").ToString, .GetRowCellValue(i, "Folder").ToString,
                                                CDate(.GetRowCellValue(i, "Date")).ToString("yyyy-MM-dd"),
                                                .GetRowCellValue(i, "Source").ToString, .GetRowCellValue(i, "MediaSize").ToString)
                        Next i
                    End With
                End If
            Case "Music Videos"
                ' Same layout as the album list, except Video and Audio take the places of Comment
                ' and Codec.
                UpdateCSVFolderfile("Artist", "Album", "Year", "Video", "Audio", "Tracks", "Media", "Folder Name", "DateAdded", "Source", "MediaSize")
                With GridView1
                    For i As Integer = 0 To .DataRowCount - 1
                        UpdateCSVFolderfile(.GetRowCellValue(i, "Artist").ToString, .GetRowCellValue(i, "Album").ToString,
                                            .GetRowCellValue(i, "Year").ToString, .GetRowCellValue(i, "Video").ToString,
                                            .GetRowCellValue(i, "Audio").ToString, .GetRowCellValue(i, "Tracks").ToString,
                                            .GetRowCellValue(i, "Media").ToString, .GetRowCellValue(i, "Folder").ToString,
                                            CDate(.GetRowCellValue(i, "Date")).ToString("yyyy-MM-dd"),
                                            .GetRowCellValue(i, "Source").ToString, .GetRowCellValue(i, "MediaSize").ToString)
                    Next i
                End With
            Case "Movies"
                ' Nine values are passed, and UpdateCSVFolderfile fills p10 and p11 with "". Every
                ' Movies line, header included, therefore ends with ",,", giving eleven fields.
                UpdateCSVFolderfile("Movie", "Year", "Video", "Audio", "Media", "Folder Name", "DateAdded", "Source", "MediaSize")
                With GridView1
                    For i As Integer = 0 To .DataRowCount - 1
                        UpdateCSVFolderfile(.GetRowCellValue(i, "Movie").ToString,
                            .GetRowCellValue(i, "Year").ToString, .GetRowCellValue(i, "Video").ToString,
                            .GetRowCellValue(i, "Audio").ToString,
                            .GetRowCellValue(i, "Media").ToString, .GetRowCellValue(i, "Folder").ToString,
                            CDate(.GetRowCellValue(i, "Date")).ToString("yyyy-MM-dd"),
                            .GetRowCellValue(i, "Source").ToString, .GetRowCellValue(i, "MediaSize").ToString)
                    Next
                End With
            Case "TV Series"
                ' Like Movies, nine values plus two empty trailing fields. The series name is read
                ' from the TVSeries column.
                UpdateCSVFolderfile("TV Series", "Episodes", "Video", "Audio", "Media", "Folder Name", "DateAdded", "Source", "MediaSize")
                With GridView1
                    For i As Integer = 0 To .DataRowCount - 1
                        UpdateCSVFolderfile(.GetRowCellValue(i, "TVSeries").ToString,
                            .GetRowCellValue(i, "Episodes").ToString, .GetRowCellValue(i, "Video").ToString,
                            .GetRowCellValue(i, "Audio").ToString,
                            .GetRowCellValue(i, "Media").ToString, .GetRowCellValue(i, "Folder").ToString,
                            CDate(.GetRowCellValue(i, "Date")).ToString("yyyy-MM-dd"),
                            .GetRowCellValue(i, "Source").ToString, .GetRowCellValue(i, "MediaSize").ToString)
                    Next
                End With
        End Select
        ' The alert names vExportFileName, so a track-list export reports MusicTracklog.csv rather
        ' than mCSVFileName.
        Dim vAL As AlertInfo
        vAL = New AlertInfo("INFORMATION", "Completed Export. File saved to: " & Path.Combine(_CSVExportFolder, vExportFileName))
        AlertControl1.Show(Me, vAL)
    End Sub
    ''' <summary>
    ''' Returns the value as a CSV field. A value is wrapped in quotes only when it contains a
    ''' comma, and its inner quotes are then doubled. For example, Smith, "Bob" becomes "Smith,
    ''' ""Bob""". A value with quotes but no comma is returned unchanged. Empty input, or any
    ''' exception, gives "".
    ''' </summary>
    Friend Shared Function CheckIfComma(pInfo As Object) As String
        Try
            Dim vInfo = GetString(pInfo)
            If vInfo.Length = 0 Then Return ""
            If vInfo.Contains(",") Then
                If vInfo.Contains("""") Then
                    vInfo = vInfo.Replace("""", """""")
                End If
                Return String.Format("""{0}""", vInfo)
            Else
                Return vInfo
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Appends exactly one line of eleven comma-separated fields to _CSVExportFolder\mCSVFileName.
    ''' Omitted parameters become empty fields. The file is opened and closed on every call, so each
    ''' grid row costs one open. A write error shows a message for that line only, and the caller's
    ''' loop goes on.
    ''' </summary>
    Private Sub UpdateCSVFolderfile(p1 As String, p2 As String, p3 As String, p4 As String, Optional p5 As String = "", Optional p6 As String = "",
                              Optional p7 As String = "", Optional p8 As String = "", Optional p9 As String = "", Optional p10 As String = "",
                              Optional p11 As String = "")
        Try
            Using sw As StreamWriter = File.AppendText(Path.Combine(_CSVExportFolder, mCSVFileName))
                'write info to the file
                Dim vText As String = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10}",
                            CheckIfComma(p1), CheckIfComma(p2), CheckIfComma(p3), CheckIfComma(p4), CheckIfComma(p5), CheckIfComma(p6),
                            CheckIfComma(p7), CheckIfComma(p8), CheckIfComma(p9), CheckIfComma(p10), CheckIfComma(p11))
                ' Environment.NewLine ends the line, so the line ending follows the platform
                ' convention.
                sw.Write(vText)
                sw.Write(Environment.NewLine)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error writing: " & Path.Combine(_CSVExportFolder, mCSVFileName) & " file - " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the folder picker at the current destination when that path exists. Afterwards it
    ''' enables Copy only when a destination is set and the grid has rows.
    ''' chkShowAlreadyInDestination is touched only when the destination is blank.
    ''' </summary>
    Private Sub bSource_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        With XtraFolderBrowserDialog1
            .DialogStyle = gFolderDialogStyle

            If Not txtDestination.Text.Trim = "" Then
                If Directory.Exists(txtDestination.Text.Trim) Then
                    .SelectedPath = txtDestination.Text.Trim
                End If
            End If

            Try
                If .ShowDialog(Me) = DialogResult.OK Then
                    txtDestination.Text = .SelectedPath
                End If
            Catch ex As Exception
                XtraMessageBox.Show("Error: " & ex.Message)
            End Try

            If txtDestination.Text.Trim = "" Then
                btnCopy.Enabled = False
                chkShowAlreadyInDestination.Enabled = True
            Else
                If GridView1.RowCount = 0 Then
                    btnCopy.Enabled = False
                Else
                    btnCopy.Enabled = True
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Colours each data row by the display text in its Copied column. Negative row handles are
    ''' skipped. "Part", blank or any other text keeps the default colour. Any exception is ignored,
    ''' so painting continues with the default appearance.
    ''' </summary>
    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Try
            Dim View As GridView = CType(sender, GridView)

            If e.RowHandle >= 0 Then
                Dim vVal As String = View.GetRowCellDisplayText(e.RowHandle, View.Columns("Copied"))
                If vVal = "Copying" Then
                    e.Appearance.ForeColor = Color.SteelBlue
                Else
                    If vVal = "Copied" Then
                        e.Appearance.ForeColor = Color.CornflowerBlue
                    Else
                        If vVal = "Pending" Then
                            e.Appearance.ForeColor = Color.Orange
                        Else
                            If vVal = "Yes" Then
                                e.Appearance.ForeColor = Color.Green
                            Else
                                If vVal = "Found" Then
                                    e.Appearance.ForeColor = Color.OrangeRed
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only sets mCancelProcessing. The running loop stops when it next checks the flag, so the
    ''' current operation finishes first.
    ''' </summary>
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mCancelProcessing = True
        Application.DoEvents()
        lblProgressInfo.Text = "Cancel Copying Pending (waiting on current operation)"
        lblProgressInfo.AutoSize = True
    End Sub
    ''' <summary>
    ''' Sets the cancel flag and lets pending messages run before closing the form, so a loop that
    ''' checks the flag can stop.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        mCancelProcessing = True
        Application.DoEvents()
        ProgressBar1.Visible = False
        lblProgressInfo.Text = "Cancel Copying Pending (waiting on current operation)"
        lblProgressInfo.AutoSize = True
        Application.DoEvents()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies the top-level files of pSource's parent folder, or of pSource itself in artist-only
    ''' mode. It can also copy the extrafanart subtree. The destination is made by replacing
    ''' pMediaSource in the path with pDestination, so Src\Artist\Album\Disc1 with source Src and
    ''' destination Dst copies Src\Artist\Album to Dst\Artist\Album. The replacement is
    ''' case-sensitive and affects every occurrence.
    ''' </summary>
    Private Sub CopyParentFolder(pSource As String, pDestination As String, pFileFilter As String, pMediaSource As String)
        'receives a path to a folder
        'calculates the drive free space in that destination drive
        'the parent folder of the folder received - and if space - copies from this folder to destionation
        'includes the extrafanart sub folder
        Try
            'We want the files in the Parent directory but NOT any files in sub folders
            Dim vDir As IO.DirectoryInfo = New IO.DirectoryInfo(pSource)
            ' A root path has no parent, so this raises an exception that the Catch reports.
            Dim vSourceFolder As String = vDir.Parent.FullName
            Dim vDstnFolder As String = vDir.Parent.FullName.Replace(pMediaSource, pDestination)

            ' In artist-only mode the folder passed in is copied itself instead of its parent.
            If mArtistOnlyMode Then
                vSourceFolder = pSource
                vDstnFolder = pSource.Replace(pMediaSource, pDestination)
            End If
            ' is the file structure in the media folder correct? should be: Source\Artist\Album\tracks
            ' so we will not copy files only in the Source root
            If vSourceFolder = pMediaSource Then Return
            'check if the Destination drive will accept this folder
            If CType(mFileCompare.CheckIfEnoughDriveSpace(vSourceFolder, vDstnFolder, False), Decimal) < 10000 Then
                ' Shown when CheckIfEnoughDriveSpace returns less than 10000. With
                ' mIgnoreNotEnoughDiskSpaceError set, the copy still goes ahead after the message.
                XtraMessageBox.Show("Not enough space on Destination Drive", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not mIgnoreNotEnoughDiskSpaceError Then
                    ' Setting the shared flag makes the calling loop stop at its next check, as
                    ' well as ending this call.
                    mCancelProcessing = True
                    Return
                End If
            End If
            If Not Directory.Exists(vDstnFolder) Then
                ' create the directory in the destination
                If mArtistOnlyMode Then
                    ' In artist-only mode a missing destination folder means nothing is copied and
                    ' no folder is created.
                    Exit Sub
                End If
                Directory.CreateDirectory(vDstnFolder)
            End If
            'copy files (no sub folders)
            Dim vFiles() As String = Directory.GetFiles(vSourceFolder, "*.*", System.IO.SearchOption.TopDirectoryOnly)
            ' Each file is tested again with File.Exists, so files removed since the listing are
            ' skipped. Metadata-only mode copies just the extensions in mMetaDataFileTypesToCopy.
            ' _ExcludeImages copies just those in mFileMediaTypesToDisplay. Otherwise every file
            ' is copied. Extensions are compared lower-case with their dot, as in ".jpg", and
            ' existing targets are overwritten.
            For Each vSourceFile As String In vFiles
                If File.Exists(vSourceFile) Then
                    If _ExcludeMediaFilesOnlyCoptMetaData Then
                        If mMetaDataFileTypesToCopy.Contains(Path.GetExtension(vSourceFile).Trim().ToLower()) Then
                            File.Copy(vSourceFile, Path.Combine(vDstnFolder, Path.GetFileName(vSourceFile)), True)
                        End If
                    Else
                        If _ExcludeImages Then
                            If mFileMediaTypesToDisplay.Contains(Path.GetExtension(vSourceFile).Trim().ToLower()) Then
                                File.Copy(vSourceFile, Path.Combine(vDstnFolder, Path.GetFileName(vSourceFile)), True)
                            End If
                        Else
                            File.Copy(vSourceFile, Path.Combine(vDstnFolder, Path.GetFileName(vSourceFile)), True)
                        End If
                    End If
                End If
            Next
            ' When extrafanart is excluded, only the top-level files are copied.
            If _ExcludeExtrafanart Then
                Exit Sub
            End If
            'copy sub folder \extrafanart (recursively)
            If Directory.Exists(Path.Combine(vSourceFolder, "extrafanart")) Then
                If Not Directory.Exists(Path.Combine(vDstnFolder, "extrafanart")) Then
                    Directory.CreateDirectory(Path.Combine(vDstnFolder, "extrafanart"))
                End If
                ' CopyDirectory copies the whole extrafanart tree, and its True argument
                ' overwrites files already in the destination.
                Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Path.Combine(vSourceFolder, "extrafanart"), Path.Combine(vDstnFolder, "extrafanart"), True)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error in 'CopyParentFolder' - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Invoke runs the label update on the thread that owns the label, so this handler also works
    ''' when the event is raised from a background thread.
    ''' </summary>
    Private Sub objRunRoboCopyWithProgress_CurrentFileCopying(pProgress As String) Handles objRunRoboCopyWithProgress.CurrentFileCopying
        lblCurrentFolder.Invoke(New Action(Sub()
                                               lblCurrentFolder.Text = pProgress
                                               lblCurrentFolder.Refresh()
                                               Application.DoEvents()
                                           End Sub))

    End Sub
    ''' <summary>
    ''' Starts the program with its arguments and no console window, then blocks the calling thread
    ''' until it exits. A start failure is reported in a message box.
    ''' </summary>
    Private Sub RunExeBG(pExePathAndName As String, pCommandLineArgs As String, worker As BackgroundWorker, e As DoWorkEventArgs)
        Try
            Dim psInfo = New ProcessStartInfo(pExePathAndName, pCommandLineArgs)
            psInfo.CreateNoWindow = True
            Using p = New Process()
                p.StartInfo = psInfo
                p.Start()
                p.WaitForExit()
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error running external program:  " & pExePathAndName & " " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For each grid row, checks whether its folder exists under the destination and writes "",
    ''' "Yes" or "Part" into Copied for GridView1_RowStyle to colour. The matches it counts include
    ''' both Yes and Part. The loop ends early when mCancelProcessing is set.
    ''' </summary>
    Private Sub CheckIfSourceFoldersExistOnDst()
        ' scans current grid folders specified as Source and looks for this folder in the destination folder
        ' if found and the contents are same, then marks as found
        Dim vResult As Long
        Dim vCount As Integer = 0
        Dim vSrcnFolder As String
        Dim vSource As String
        If GridView1.RowCount = 0 Then Return
        If txtDestination.Text.Trim = "" Then
            XtraMessageBox.Show("If you set a 'Destination Folder' this program will Check available Drive Space for that folder's drive")
            Return
        End If
        lblProgressInfo.Text = ""
        lblProgressInfo.Visible = True
        lblProgressInfo.AutoSize = True
        Dim iRow As Integer
        Dim iRowActual As Integer
        Dim vInfo As String = mMEDIATYPE_MODE
        ' Music is reported as Albums, for example "Checking: 3 of 40 Albums".
        If vInfo = "Music" Then vInfo = "Albums"
        For iRow = 0 To GridView1.DataRowCount - 1
            If mCancelProcessing Then Exit For
            iRowActual = iRow + 1
            lblProgressInfo.Text = String.Format("Checking: {0} of {1} {2}", iRowActual, GridView1.DataRowCount, vInfo)
            vSrcnFolder = GridView1.GetRowCellValue(iRow, "Folder").ToString
            vSource = GridView1.GetRowCellValue(iRow, "Source").ToString
            vResult = DoesSourceFolderExistOnDestination(vSrcnFolder, txtDestination.Text.Trim, vSource, "*.*")
            Select Case vResult
                Case 0
                    'not found
                    GridView1.SetRowCellValue(iRow, "Copied", "")
                Case 1
                    'Album found in destination folder
                    GridView1.SetRowCellValue(iRow, "Copied", "Yes")
                    vCount += 1
                Case Else
                    GridView1.SetRowCellValue(iRow, "Copied", "Part")
                    vCount += 1
            End Select
            ' Lets the label repaint and lets a Cancel click set mCancelProcessing during the
            ' loop.
            Application.DoEvents()
        Next
        If vCount > 0 Then
            lblProgressInfo.Text = String.Format("Completed Checking - {0} matching folders found", vCount)
        Else
            lblProgressInfo.Text = "Completed Checking - No matching folders found"
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Builds the destination path by removing pSource from the folder path and appending what is
    ''' left to the destination. For example, Src\Artist\Album with source Src and destination Dst
    ''' gives Dst\Artist\Album. This relies on the remainder starting with a separator. A positive
    ''' result from CompareFolderFilesAndGetSpaceRequired means the folders differ.
    ''' </summary>
    Private Function DoesSourceFolderExistOnDestination(pSourceMediaFolder As String, pDestinationMediaFolder As String, pSource As String, pFileFilter As String) As Integer
        ' returns 0 not there: pSourceMediaFolder is an album folder name. does it exist in the destination folder
        ' returns 1 if the pSourceMediaFolder is found - and the files in each folder are identical
        ' returns 2 if the pSourceMediaFolder is found - but NOT identical it also checks if there are new files added to the
        ' Source than do not exist in the Distination
        Dim vDstnFolder As String = pDestinationMediaFolder & pSourceMediaFolder.Replace(pSource, "")
        If Directory.Exists(vDstnFolder) Then
            If mFileCompare.CompareFolderFilesAndGetSpaceRequired(pSourceMediaFolder, vDstnFolder, True) > 0 Then
                Return 2
            Else
                Return 1
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Checking the box resets mCancelProcessing before the scan; otherwise an earlier cancel would
    ''' end the scan at once. Copy is then enabled by the same rule used after browsing.
    ''' </summary>
    Private Sub chkShowAlreadyInDestination_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAlreadyInDestination.CheckedChanged
        If chkShowAlreadyInDestination.Checked Then
            mShowAlbumsInDestinationFolder = True
            mCancelProcessing = False
            CheckIfSourceFoldersExistOnDst()
        Else
            mShowAlbumsInDestinationFolder = False
        End If
        If txtDestination.Text.Trim = "" Then
            btnCopy.Enabled = False
        Else
            If GridView1.RowCount = 0 Then
                btnCopy.Enabled = False
            Else
                btnCopy.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' The media source preferences are reloaded only if the dialog was not cancelled.
    ''' _FormIsLoading is true only while they reload.
    ''' </summary>
    Private Sub barBtnSources_ItemClick(sender As Object, e As ItemClickEventArgs) Handles barBtnSources.ItemClick
        Dim vfrm As frmMediaSources = New frmMediaSources
        vfrm.ShowDialog(Me)
        Application.DoEvents()
        If vfrm.FormWasCancelled Then
            Exit Sub
        End If
        _FormIsLoading = True
        GetPreferenceSettings()
        _FormIsLoading = False
    End Sub
    ''' <summary>
    ''' The flag is cleared here as well, because ImportFromFromCSVFile can leave after setting it,
    ''' for example on a read error.
    ''' </summary>
    Private Sub bnarBtnImportCSV_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bnarBtnImportCSV.ItemClick
        ImportFromFromCSVFile()
        mImportingCSVFile = False
    End Sub
    ''' <summary>
    ''' Needs scanned folders in _mdtFolders before it runs. It parses the chosen file with
    ''' TextFieldParser, which reads the quoted fields that CheckIfComma writes. The first record is
    ''' treated as the header. For each later record, the field at mCSVFolderNameIndex is passed to
    ''' FindFolderNameInGrid, and each True adds to vCount.
    ''' </summary>
    Private Sub ImportFromFromCSVFile()
        Dim vFileName As String = ""
        Dim iCount As Integer = 0
        Dim vCount As Integer = 0

        ' A missing table and an empty one both give the same warning.
        If _mdtFolders Is Nothing Then
            XtraMessageBox.Show("You must first Scan source folders and add media before Importing existing folders from a CSV file",
                                "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If _mdtFolders.Rows.Count = 0 Then
            XtraMessageBox.Show("You must first Scan source folders and add media before Importing existing folders from a CSV file",
                                "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            XtraOpenExcelFileDialog.Filter = "CSV|*.csv"
            If XtraOpenExcelFileDialog.ShowDialog() = DialogResult.OK Then
                If XtraOpenExcelFileDialog.FileName <> "" Then
                    vFileName = XtraOpenExcelFileDialog.FileName
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Import Error. Opening file: " & ex.Message)
        End Try
        If vFileName <> "" Then
            If Not CheckIfValidCSVImportFile(vFileName) Then
                XtraMessageBox.Show("CSV File is not in the expected format (this program's export file format)",
                                    "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            mImportingCSVFile = True
            Try
                Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(vFileName)
                    MyReader.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                    MyReader.SetDelimiters(",")
                    MyReader.HasFieldsEnclosedInQuotes = True
                    Dim currentRow As String()

                    'Loop through all fields in the file.  
                    'If any lines are corrupt, report an error and continue parsing.
                    While Not MyReader.EndOfData
                        ' The header is read outside the inner Try, so a malformed header goes to
                        ' the outer Catch and ends the import. A record too short for
                        ' mCSVFolderNameIndex raises an index error, not MalformedLineException,
                        ' and also ends the import.
                        If iCount > 0 Then
                            Try
                                currentRow = MyReader.ReadFields()
                                If FindFolderNameInGrid(currentRow(mCSVFolderNameIndex).ToString) Then
                                    vCount += 1
                                End If
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                XtraMessageBox.Show("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try
                        Else
                            currentRow = MyReader.ReadFields()
                        End If
                        ' iCount counts skipped malformed records as well, so it is the number of
                        ' records read, header included.
                        iCount += 1
                    End While
                End Using
            Catch ex As Exception
                XtraMessageBox.Show("Import Error:  " & ex.Message)
                Exit Sub
            End Try
        Else
            Exit Sub
        End If

        ' iCount - 1 leaves out the header, so a file with a header and 40 records reports 40.
        XtraMessageBox.Show("Import Completed. Found: " & vCount & " folders in: " & (iCount - 1) & " in the CSV")
        mImportingCSVFile = False

    End Sub
End Class
