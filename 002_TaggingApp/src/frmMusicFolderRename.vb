' Reorganises music album folders on disk in one of two modes, chosen with radio buttons and kept
' in settings. In SPLIT mode, each top-level folder of the source named like 'Artist - Album' is
' moved to Source\Artist\Album. In the other mode, each folder holding media files is renamed to
' 'Artist - Album' and moved next to its parent artist folder. Scan fills a DataTable bound to the
' grid with the planned moves, rebuilding the columns for the current mode. Rename then carries
' them out: from the grid's rows in the artist mode, but from a fresh directory listing in SPLIT
' mode. The source folder, the mode and the form layout are read at load and written back on close
' through the configuration manager.
Imports System.IO
Imports DevExpress.Utils.CommonDialogs
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports TaggingApp.IsolatedStorage

Public Class frmMusicFolderRename
    Private ConfigManager As ConfigurationManager

    ''' <summary>
    ''' The rows shown in the grid, replaced on each scan. Its columns depend on the mode: Current,
    ''' NewFolder and Error for SPLIT; Folder, ArtistFolder, AlbumFolder, NewFolder and Error
    ''' otherwise.
    ''' </summary>
    Private mdtFiles As DataTable
    ''' <summary>
    ''' The trimmed source path, captured when Rename is clicked. SPLIT mode creates the artist
    ''' folders directly under it.
    ''' </summary>
    Private mRootFolderName As String
    ''' <summary>
    ''' A file's lowercased extension is looked up among the space-separated entries of this text,
    ''' so entries stay lowercase with a leading dot and are separated by spaces.
    ''' </summary>
    Private mFileMediaTypesToProcess As String = ".flac .m4a .mka .wav .dsf  .dff .dts .mp3 .aac .ape .wavpack .wma .ogg .aiff .m2ts .mkv .vob .mp4 .avi"

    ''' <summary>
    ''' Set to "SPLIT" or "RENAMEWITHARTIST", but every test compares only against "SPLIT". Any
    ''' other value, including one read from settings, therefore acts as the artist-rename mode.
    ''' </summary>
    Private _Mode As String = "SPLIT"

    Public Sub New()
        InitializeComponent()
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub frmMusicFolderRename_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)

        tbSource.Text = ConfigManager.Read("MusicRenameSFolder", "")
        txtDestination.Text = ConfigManager.Read("MusicRenameDFolder", "")

        ' Setting a radio button's Checked raises its CheckedChanged handler, which sets _Mode to
        ' the same value and unchecks the other button. Any saved value other than SPLIT selects
        ' the artist-rename option.
        _Mode = ConfigManager.Read("MusicFolderRenameMode", "SPLIT")
        If _Mode = "SPLIT" Then
            rbtnSplitFolderToArtistAlbum.Checked = True
        Else
            rbtnRenameAlbumFolderWithArtist.Checked = True
        End If

        SetFormUIControls()
    End Sub

    Public Sub formClose() Handles Me.FormClosed
        ConfigManager.WriteFormSettings(Me)

        ' The destination folder is not written here; it is saved only when it is chosen through
        ' its browse button.
        ConfigManager.Write("MusicRenameSFolder", _tbSource.Text.Trim)
        ConfigManager.Write("MusicFolderRenameMode", _Mode)

        ConfigManager.Persist()
    End Sub

    ''' <summary>
    ''' Called after every action that changes the source text, the grid rows or the mode. Scan
    ''' needs a source path, Rename needs at least one grid row, and the destination controls are
    ''' enabled only in the artist-rename mode.
    ''' </summary>
    Private Sub SetFormUIControls()
        If tbSource.Text <> "" Then
            btnScan.Enabled = True
        Else
            btnScan.Enabled = False
        End If
        
        If GridView1.DataRowCount > 0 Then
            btnRename.Enabled = True
        Else
            btnRename.Enabled = False
        End If
        
        If rbtnSplitFolderToArtistAlbum.Checked Then
            lblDestination.Enabled = False
            txtDestination.Enabled = False
            btnBrowseDEstination.Enabled = False

            Label1.Text = "Split Music Folders named in format: 'ARTIST - ALBUM NAME' containing music media into"
            Label2.Text = "separate new 'ARTIST\ALBUM NAME' folders (moving music media files to new Album folder)"
        Else
            lblDestination.Enabled = True
            txtDestination.Enabled = True
            btnBrowseDEstination.Enabled = True

            Label1.Text = "Move Music Folders named in format: 'ALBUM NAME' under an 'ARTIST' folder containing music media into"
            Label2.Text = "new 'ARTIST - ALBUM NAME' folders (moving music media files to new 'ARTIST - ALBUM NAME' folder)"
        End If
        
    End Sub

    ''' <summary>
    ''' Each radio handler also unchecks the other button, which raises that button's
    ''' CheckedChanged. Its If test is then false, so only the button being checked changes _Mode.
    ''' </summary>
    Private Sub rbtnSplitFolderToArtistAlbum_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSplitFolderToArtistAlbum.CheckedChanged
        If rbtnSplitFolderToArtistAlbum.Checked Then
            _Mode = "SPLIT"
            rbtnRenameAlbumFolderWithArtist.Checked = False
        End If

        SetFormUIControls()
    End Sub
    
    Private Sub rbtnRenameAlbumFolderWithArtist_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnRenameAlbumFolderWithArtist.CheckedChanged
        If rbtnRenameAlbumFolderWithArtist.Checked Then
            _Mode = "RENAMEWITHARTIST"
            rbtnSplitFolderToArtistAlbum.Checked = False
        End If

        SetFormUIControls()
    End Sub

    ''' <summary>
    ''' The dialog opens at the current source only when that path exists. The chosen path is saved
    ''' to settings at once, not only when the form closes.
    ''' </summary>
    Private Sub bSource_Click(sender As Object, e As EventArgs) Handles btnSourceBrowse.Click
        If tbSource.Text.Trim <> "" Then
            If Directory.Exists(tbSource.Text.Trim) Then
                XtraFolderBrowserDialog1.SelectedPath = tbSource.Text.Trim
            End If
        End If

        Try
           
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle

            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                tbSource.Text = XtraFolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        If tbSource.Text <> "" Then ConfigManager.Write("MusicRenameSFolder", tbSource.Text)

        SetFormUIControls()
    End Sub
    
    Private Sub SetDataAsSplitFolders()
        mdtFiles = New DataTable
        With mdtFiles.Columns
            .Add("Current")
            .Add("NewFolder")
            .Add("Error")
        End With

        GridControl1.DataSource = mdtFiles
        ' Columns of a scan in the other mode are replaced by this table's.
        GridView1.PopulateColumns()

        With GridView1
            ' Widths are fractions of the grid width; for example, a 1000-pixel grid gives 300,
            ' 300 and 330.
            .VisibleColumns(0).Width  = GridControl1.Width * 0.3
            .VisibleColumns(1).Width  = GridControl1.Width * 0.3
            .VisibleColumns(2).Width  = GridControl1.Width * 0.33
        End With
    End Sub
   
    ''' <summary>
    ''' In SPLIT mode the grid is not consulted: the source folder is listed again and every
    ''' eligible subfolder is moved, so no scan is needed. The other mode works only from grid rows.
    ''' That is why it checks that the current table has a Folder column, which only the
    ''' artist-rename scan creates.
    ''' </summary>
    Private Sub btnRename_Click(sender As Object, e As EventArgs) Handles btnRename.Click
        If tbSource.Text.Trim = "" Then
            XtraMessageBox.Show("You must set a Source Directory", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        If Not Directory.Exists(tbSource.Text.Trim) Then
            XtraMessageBox.Show("The Source Directory does not exist", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        mRootFolderName = tbSource.Text.Trim

        If _Mode <> "SPLIT" AndAlso (mdtFiles Is Nothing OrElse Not mdtFiles.Columns.Contains("Folder")) Then
            XtraMessageBox.Show("Scan the Source Directory in this mode before renaming", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Both buttons stay disabled until SetFormUIControls re-enables them, based on the source
        ' text and row count, after the work finishes.
        btnRename.Enabled = False
        btnScan.Enabled = False

        If _Mode = "SPLIT" Then
            Dim rootFolder As New DirectoryInfo(tbSource.Text.Trim)
            For Each di As DirectoryInfo In rootFolder.GetDirectories
                ' Hidden or system folders and the recycle bin folder are skipped, the same filter
                ' the scan uses.
                If (di.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And di.Name <> "$RECYCLE.BIN" Then
                    ProcessArtistAlbumDirectory(di)
                End If
            Next
        Else
            ProcessAlbumFolders()
        End If

        SetFormUIControls()
        XtraMessageBox.Show("Completed")
    End Sub

    ''' <summary>
    ''' pCurrent is a bare folder name, not a path, so NewFolder holds a relative 'Artist\Album'
    ''' path. No dash check is made first. If the split leaves the artist or album empty, the result
    ''' is an error row rather than a message box.
    ''' </summary>
    Private Sub AddAlbumFolderInfo(pCurrent As String)
        Dim newFolderName As String = ""
        Dim artistFolder As String = ""
        Dim albumFolder As String = ""
        Dim [error] As String = ""

        GetArtistAndTitleFromFileFolderName(pCurrent, artistFolder, albumFolder)

        If artistFolder <> "" And albumFolder <> "" Then
            newFolderName = IO.Path.Combine(artistFolder, albumFolder)
        Else
            [error] = "Unable to Split the current folder name into 'Artist' and 'Album'"
        End If

        Try
            Dim rw As DataRow = mdtFiles.NewRow
            
            rw("Current") = pCurrent
            rw("NewFolder") = newFolderName
            rw("Error") = [error]
            
            mdtFiles.Rows.Add(rw)
            ' DoEvents lets the grid repaint as rows arrive during a long scan.
            Application.DoEvents()

        Catch ex As Exception
            XtraMessageBox.Show("Error adding Album folder info: " & pCurrent & " - " & ex.Message)
        End Try
    End Sub
    
    
    Private Sub btnScan_Click(sender As Object, e As EventArgs) Handles btnScan.Click
        If tbSource.Text.Trim = "" Then
            XtraMessageBox.Show("You must set a Source Directory", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        If Not Directory.Exists(tbSource.Text.Trim) Then
            XtraMessageBox.Show("The Source Directory does not exist", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' SPLIT mode scans only the source's direct subfolders; the other mode walks the whole
        ' tree.
        If _Mode = "SPLIT" Then
            SetDataAsSplitFolders()

            Dim rootFolder As New DirectoryInfo(tbSource.Text.Trim)
            For Each di As DirectoryInfo In rootFolder.GetDirectories
                If (di.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And di.Name <> "$RECYCLE.BIN" Then
                    AddAlbumFolderInfo(di.Name)
                End If
            Next
            
            SetFormUIControls()
        Else
            SetDataAsRenameFoldersWithArtist()

            Dim rootFolder As New DirectoryInfo(tbSource.Text.Trim)
            ProcessMediaDirectoryTree(rootFolder)

            SetFormUIControls()
        End If
    End Sub

    ''' <summary>
    ''' Only names containing one of four dash forms with a space on each side are split: hyphen, en
    ''' dash, minus sign or em dash. If the split leaves the artist or album empty, the folder is
    ''' left in place without a message.
    ''' </summary>
    Private Sub ProcessArtistAlbumDirectory(pDirectory As DirectoryInfo)
        Dim ArtistName$ = ""
        Dim AlbumName$ = ""
        Dim newArtistFolder$ = ""
        Dim newAlbumFolder$ = ""


        If pDirectory.Name.Contains(" - ") Or pDirectory.Name.Contains(" – ") Or pDirectory.Name.Contains(" − ") Or pDirectory.Name.Contains(" — ") Then
            GetArtistAndTitleFromFileFolderName(pDirectory.Name, ArtistName, AlbumName)

            If ArtistName <> "" And AlbumName <> "" Then
                ' The artist folder is created first because the move needs the destination's
                ' parent to exist. It is kept even when the album move is then skipped. For
                ' example, root D:\Music and folder 'ArtistA - AlbumX' give
                ' D:\Music\ArtistA\AlbumX.
                newArtistFolder = IO.Path.Combine(mRootFolderName, ArtistName)
                If Not Directory.Exists(newArtistFolder) Then
                     Directory.CreateDirectory(newArtistFolder)
                End If
                
                newAlbumFolder = IO.Path.Combine(newArtistFolder, AlbumName)

                ' DirectoryInfo.MoveTo throws if the album folder already exists under the artist
                ' folder, so such a folder is reported and left in place.
                If Directory.Exists(newAlbumFolder) Then
                    XtraMessageBox.Show("Folder name: " & pDirectory.Name & " cannot be moved as " & newAlbumFolder & " already exists and will be ignored")
                Else
                    pDirectory.MoveTo(newAlbumFolder)
                End If
            End If
        Else
            XtraMessageBox.Show("Folder name: " & pDirectory.Name & " does not contain a hypen/dash/minus character to split by 'Artist - Title' and will be ignored")
        End If
    End Sub

    ''' <summary>
    ''' Folder holds the artist folder's full path and is hidden, and ArtistFolder and AlbumFolder
    ''' are read-only. NewFolder stays editable, so a name typed in the grid is the one the move
    ''' uses.
    ''' </summary>
    Private Sub SetDataAsRenameFoldersWithArtist()
        mdtFiles = New DataTable
        With mdtFiles.Columns
            .Add("Folder")
            .Add("ArtistFolder")
            .Add("AlbumFolder")
            .Add("NewFolder")
            .Add("Error")
        End With

        GridControl1.DataSource = mdtFiles
        ' Columns of a scan in the other mode are replaced by this table's.
        GridView1.PopulateColumns()

        With GridView1
            .Columns("Folder").Visible = False
            .Columns("Folder").OptionsColumn.ReadOnly = True
            
            .Columns("ArtistFolder").OptionsColumn.ReadOnly = True
            .Columns("AlbumFolder").OptionsColumn.ReadOnly = True

            ' With Folder hidden, visible columns 0 to 2 are ArtistFolder, AlbumFolder and
            ' NewFolder; the Error column keeps its default width.
            .VisibleColumns(0).Width  = GridControl1.Width * 0.25
            .VisibleColumns(1).Width  = GridControl1.Width * 0.25
            .VisibleColumns(2).Width  = GridControl1.Width * 0.45
        End With
    End Sub
    
    ''' <summary>
    ''' Walks the tree depth-first, with children in name order. Each directory is checked before
    ''' its subfolders, so the source folder itself is also a candidate, with its own parent taken
    ''' as the artist. A failure while listing subfolders shows a message and abandons only the
    ''' remaining children of that directory.
    ''' </summary>
    Private Sub ProcessMediaDirectoryTree(pDirectory As DirectoryInfo)
        LoadAlbumDirectory(pDirectory)

        Try
            For Each iDirectory In pDirectory.GetDirectories().OrderBy(Function(x) x.Name)
                If (iDirectory.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0 And iDirectory.Name <> "$RECYCLE.BIN" Then
                    ProcessMediaDirectoryTree(iDirectory)
                End If
            Next
        Catch ex As Exception
            XtraMessageBox.Show("error")
        End Try
    End Sub

    ''' <summary>
    ''' Each folder holding at least one media file becomes one row, with its parent taken as the
    ''' artist. For example, D:\Music\ArtistA\AlbumX gives Folder D:\Music\ArtistA, ArtistFolder
    ''' ArtistA, AlbumFolder AlbumX and NewFolder 'ArtistA - AlbumX'.
    ''' </summary>
    Private Sub LoadAlbumDirectory(pDirectory As DirectoryInfo)

        If DoesFolderContainMediaFiles(pDirectory) Then
            Try
                Dim rw As DataRow = mdtFiles.NewRow

                rw("Folder") = pDirectory.Parent.FullName
                rw("ArtistFolder") = pDirectory.Parent.Name
                rw("AlbumFolder") = pDirectory.Name
                
                rw("NewFolder") = pDirectory.Parent.Name & " - " & pDirectory.Name
                
                mdtFiles.Rows.Add(rw)
                Application.DoEvents()

            Catch ex As Exception
                XtraMessageBox.Show("Error adding Album folder info: " & pDirectory.Parent.FullName & " - " & ex.Message)
            End Try
        End If
    End Sub
  
    ''' <summary>
    ''' Returns on the first file whose lowercased extension is in the list. A file with no
    ''' extension never matches, because the split drops empty entries; this also absorbs the double
    ''' space in the list.
    ''' </summary>
    Private Function DoesFolderContainMediaFiles(pDirectory As DirectoryInfo) As Boolean
        For Each iFile As IO.FileInfo In pDirectory.GetFiles("*.*").OrderBy(Function(x) x.Name)
            If mFileMediaTypesToProcess.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Contains(iFile.Extension.Trim.ToLower) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub btnBrowseDEstination_Click(sender As Object, e As EventArgs) Handles btnBrowseDEstination.Click
        If txtDestination.Text.Trim <> "" Then
            If Directory.Exists(txtDestination.Text.Trim) Then
                XtraFolderBrowserDialog1.SelectedPath = txtDestination.Text.Trim
            End If
        End If

        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle

            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                txtDestination.Text = XtraFolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

        If txtDestination.Text <> "" Then ConfigManager.Write("MusicRenameDFolder", txtDestination.Text)

        SetFormUIControls()
    End Sub
    
    ''' <summary>
    ''' Rows are read through the view, so they follow its current sort and filter. They are
    ''' collected before any move, so the loop works from a fixed list even though each move changes
    ''' that row's Error value.
    ''' </summary>
    Private Sub ProcessAlbumFolders()
        Dim sourceFolderList As New List(Of String)
        Dim dataRowList As New ArrayList
        For i = 0 To GridView1.DataRowCount - 1
            Dim row As DataRow = GridView1.GetDataRow(i)
            dataRowList.Add(row)

            sourceFolderList.Add(row.Item("Folder"))
            Application.DoEvents()
        Next

        Dim sfDistinct = sourceFolderList.Distinct().ToList()

        ProgressBarControl1.Properties.Minimum = 0
        ProgressBarControl1.Properties.Maximum = dataRowList.Count
        ProgressBarControl1.Visible = True

        Dim pbPosn% = 0
        For Each row As DataRow In dataRowList
            Application.DoEvents()

            pbPosn += 1
            
            MoveAlbumFolderToNewArtistAlbumFolder(row)
            
            ProgressBarControl1.Increment(1)
        Next

        For Each artistFolder As String In sfDistinct
            MoveArtistFolder(artistFolder)
        Next
        
        ProgressBarControl1.Visible = False
    End Sub
    
    ''' <summary>
    ''' Moves the album out of the artist folder into a new folder beside the artist folder, in the
    ''' artist folder's parent. For example, Folder D:\Music\ArtistA with AlbumFolder AlbumX moves
    ''' D:\Music\ArtistA\AlbumX to D:\Music\ArtistA - AlbumX. Returns False only when an exception
    ''' is caught; an existing target is marked Error but still returns True.
    ''' </summary>
    Private Function MoveAlbumFolderToNewArtistAlbumFolder(pRow As DataRow) As Boolean
        Try
            Dim newFolderName As String = pRow("NewFolder")
            Dim di As New DirectoryInfo(pRow("Folder"))
            newFolderName = IO.Path.Combine(di.Parent.FullName, newFolderName)
            
            Dim oldFolderName As String = IO.Path.Combine(pRow("Folder"), pRow("AlbumFolder"))
            
            If Not Directory.Exists(newFolderName) Then
                Directory.Move(oldFolderName, newFolderName)
                pRow.Item("Error") = "Done"
            Else
                pRow.Item("Error") = "Error"
                ' Column index 3 is NewFolder in this table, so the reason is attached to the new
                ' name's cell.
                pRow.SetColumnError(3, "Unable tp create new folder as it already exists")
            End If

            ' Marks the row unchanged after its status is set; the exception path skips this step.
            pRow.AcceptChanges()

            Return True
            
        Catch ex As Exception
            pRow.Item("Error") = "Error"
            pRow.SetColumnError(3, ex.Message)
  
        End Try

        Return False
    End Function
    
    Private Function MoveArtistFolder(pFolder As String) As Boolean

        Return True
    End Function

End Class
