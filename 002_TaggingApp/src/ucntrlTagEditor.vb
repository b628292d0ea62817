' A user control edits tag fields for the rows selected in an external grid. It loads grid values
' into dropdown textboxes and writes edits back to every selected row. Two dictionaries map field
' names to control names and back, so LoadTag can find the control for a column and SaveTagToGrid
' can find the column for a control. IsLoading stops write-back while the fields are being filled,
' and isSavingChangesToGrid stops reloading while the grid is being written, so the two paths do
' not feed each other. The GridView property has to be set before any load, because setting it
' clears IsLoading and every loader reads from it. Cover art is kept as a byte array, shown in the
' picture editor and written to the Cover column of the selected rows, but only when the selection
' spans a single folder.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports MMHDatabase
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ucntrlTagEditor
    Inherits XtraUserControl

    Sub New()
        ' This call is required by the designer.
        IsLoading = True
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Gives the scale relative to the standard 96 DPI. For example, a 144 DPI device
            ' yields 1.5. If the DPI cannot be read, the factor stays at 1.
            TextScaleFactor = Me.DeviceDpi / 96
        Catch ex As Exception
            TextScaleFactor = 1
        End Try

        ' Keys are grid column names and values are control names. LoadTag fetches each control
        ' through Me.Controls by this name, so the names must match controls placed directly on
        ' this user control. Columns that are not in this map are ignored by LoadTag.
        _FieldControlsFileldNameKey = New Dictionary(Of String, String) From {
            {"Track", "ddtbTrack"},
            {"TrackCount", "ddtbTrackCount"},
            {"Disc", "ddtbDisc"},
            {"DiscCount", "ddtbDiscCount"},
            {"Artist", "ddtbArtist"},
            {"Title", "ddtbTitle"},
            {"Album", "ddtbAlbum"},
            {"AlbumArtist", "ddtbAlbumArtist"},
            {"Year", "ddtbYear"},
            {"Genre", "ddtbGenre"},
            {"Comment", "ddtbComments"},
            {"DiscSubTitle", "ddtbDiscSubTitle"},
            {"Remixed", "ddtbRemixed"},
            {"MUSICBRAINZ_ArtistID", "ddtbMBZArtistID"},
            {"MUSICBRAINZ_AlbumArtistID", "ddtbMBZAlbumArtistID"},
            {"MUSICBRAINZ_AlbumID", "ddtbMBZAlbumID"},
            {"MUSICBRAINZ_ReleaseGroupID", "ddtbMBZReleaseGroupID"}
    }

        ' Reverse map used by SaveTagToGrid to turn the sending control's name back into a column
        ' name. ToDictionary throws on duplicate keys, so each control name must appear only once
        ' in the map above.
        _FieldControlsControlNameKey = _FieldControlsFileldNameKey.ToDictionary(Function(x) x.Value, Function(x) x.Key)
        ' Handlers are wired here in the constructor, while _GridCellUpdateFromTagEditorMode still
        ' holds its default "", so the EditValueChanged branch is the one taken. Setting that
        ' property later does not change which events are wired.
        AddContolHandlers()

        chkUsePropercaseTags.Checked = gUsePropercaseTags
    End Sub

#Region "TagEditor Properties"

    ''' <summary>
    ''' Sets whether the Artist is used in the new File Name.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property UseArtistInFileName As Boolean
        Set(value As Boolean)
            _UseArtistInFileName = value
        End Set
    End Property
    Dim _UseArtistInFileName As Boolean = False

    ''' <summary>
    ''' The Tag Editor need to keep track of the last Folder used to browse for 
    ''' the Cover Art.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property LastFolderSelected As String
        Set(value As String)
            _LastFolderSelected = value
        End Set
    End Property
    Dim _LastFolderSelected As String = ""

    ''' <summary>
    ''' Sets when the Cell is updated from the Tag Editor: on "EditValueChanged" (or empty) or on "Leave"
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property GridCellUpdateFromTagEditorMode As String
        Set(value As String)
            _GridCellUpdateFromTagEditorMode = value
        End Set
    End Property
    Dim _GridCellUpdateFromTagEditorMode As String = ""

    ''' <summary>
    ''' Updates the Cover Art with the Current User Control Value
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property CoverArtImage As Byte()
        Set(value As Byte())
            _CoverArtImage = value
        End Set
        Get
            Return _CoverArtImage
        End Get
    End Property
    Dim _CoverArtImage As Byte() = Nothing

    ''' <summary>
    ''' Updates the Cover Image flag to indicate it's value has changed. 
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public WriteOnly Property CoverImageChanged As Boolean
        Set(value As Boolean)
            _CoverImageChanged = value
        End Set
    End Property
    Dim _CoverImageChanged As Boolean = False

    ''' <summary>
    ''' Get/Set the reference to the External Grid 
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property GridView As GridView
        Set(value As GridView)
            _GridView = value
            ' A non-null grid ends the loading state begun in the constructor. Before this,
            ' SaveTagToGrid ignores every edit.
            If _GridView IsNot Nothing Then IsLoading = False
        End Set
        Get
            Return _GridView
        End Get
    End Property
    Dim _GridView As GridView

    ''' <summary>
    ''' The Selected Grid Row Handles
    ''' </summary>
    Dim _SelectedGridRows As New List(Of Integer)

    ''' <summary>
    ''' Data rows for the handles in _SelectedGridRows, in the same order. LoadTag aggregates over
    ''' these when more than one row is selected.
    ''' </summary>
    Dim _SelectedRowList As List(Of DataRow)

    ''' <summary>
    ''' Distinct Folder values of the selected rows. More than one entry is treated as several
    ''' albums being loaded.
    ''' </summary>
    Dim _FolderList As List(Of String)

    ''' <summary>
    ''' While true, btnFindCover_Click and SaveCoverToGrid refuse to change cover art.
    ''' </summary>
    Dim _MultipleAlbumsLoaded As Boolean = False

    ''' <summary>
    ''' Dictionary Key Value Pair Objects to store the Field Name and relate it to the Control Name
    ''' </summary>
    Dim _FieldControlsFileldNameKey As Dictionary(Of String, String)
    Dim _FieldControlsControlNameKey As Dictionary(Of String, String)

#End Region

    Public Event TagSaved() 'Let the Tag Saved Event be passed on to the Outer TagEditor components

    Private TextScaleFactor As Double
    Dim IsLoading As Boolean = True
    ''' <summary>
    ''' Connects every field control to SaveTagToGrid, firing either on each edit or only when the
    ''' control loses focus.
    ''' </summary>
    Private Sub AddContolHandlers()

        Select Case _GridCellUpdateFromTagEditorMode
            Case "EditValueChanged", ""
                AddHandler ddtbTrack.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbTrackCount.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbDisc.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbDiscCount.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbArtist.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbTitle.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbAlbum.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbAlbumArtist.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbYear.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbGenre.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbComments.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbDiscSubTitle.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbRemixed.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbMBZArtistID.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbMBZAlbumArtistID.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbMBZAlbumID.EditValueChanged, AddressOf SaveTagToGrid
                AddHandler ddtbMBZReleaseGroupID.EditValueChanged, AddressOf SaveTagToGrid
            Case "Leave"
                AddHandler ddtbTrack.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbTrackCount.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbDisc.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbDiscCount.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbArtist.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbTitle.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbAlbum.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbAlbumArtist.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbYear.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbGenre.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbComments.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbDiscSubTitle.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbRemixed.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbMBZArtistID.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbMBZAlbumArtistID.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbMBZAlbumID.Leave, AddressOf SaveTagToGrid
                AddHandler ddtbMBZReleaseGroupID.Leave, AddressOf SaveTagToGrid
        End Select
    End Sub

    ''' <summary>
    ''' Drops the image references held by the control when it is disposed.
    ''' </summary>
    Private Sub ucntrlTagEditor_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        _CoverArtImage = Nothing
        peCover.Image = Nothing
    End Sub

#Region "Main User Control Functions"

    ''' <summary>
    ''' Clear Setting in the Selected Tag Editor
    ''' </summary>
    Public Sub ClearData()

        ' Emptying the selection first means any SaveTagToGrid call raised by the blanking below
        ' exits at its empty-selection check, so the grid rows keep their values.
        If _SelectedGridRows.Count > 0 Then
            _SelectedGridRows.Clear()
        End If
        ddtbTrack.Value = ""
        ddtbTrackCount.Value = ""
        ddtbDisc.Value = ""
        ddtbDiscCount.Value = ""
        ddtbArtist.Value = ""
        ddtbTitle.Value = ""
        ddtbAlbum.Value = ""
        ddtbAlbumArtist.Value = ""
        ddtbYear.Value = ""
        ddtbGenre.Value = ""
        ddtbComments.Value = ""
        ddtbDiscSubTitle.Value = ""
        ddtbRemixed.Value = ""
        ddtbMBZAlbumArtistID.Value = ""
        ddtbMBZArtistID.Value = ""
        ddtbMBZAlbumID.Value = ""
        ddtbMBZReleaseGroupID.Value = ""

        peCover.Image = Nothing
        _CoverArtImage = Nothing
        lblArtInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Set while values are being written into the grid. LoadTagFromGrid and LoadTagsFromGridRow
    ''' then do nothing, so grid events raised by those writes cannot reload the editor mid-save.
    ''' </summary>
    Private isSavingChangesToGrid As Boolean = False

    ''' <summary>
    ''' "All" reloads every editable column and resets the cover prompt. Any other name reloads only
    ''' that field but still refreshes the multiple-albums flag.
    ''' </summary>
    Public Sub LoadTagFromGrid(pFieldName As String)
        If Not isSavingChangesToGrid Then
            ' Re-reads the grid's current selection on every call, so the editor always reflects
            ' the latest selection.
            GetSelectedGridRows()
            If pFieldName = "All" Then
                _CoverImageChanged = False
                For Each col As GridColumn In _GridView.Columns
                    ' Read-only columns are not loaded. LoadTag also skips columns that have no
                    ' entry in the field map.
                    If Not col.ReadOnly Then
                        LoadTag(col.FieldName)
                    End If
                Next
                ' set Cover Art prompt
                If _FolderList.Count > 1 Then
                    ' For example, two selected rows from folders A and B give a count of 2. The
                    ' cover is cleared and the prompt changes, and cover changes are then refused
                    ' until a single-folder selection is loaded.
                    _MultipleAlbumsLoaded = True
                    peCover.Image = Nothing
                    peCover.Properties.NullText = "Multiple Albums Covers"
                Else
                    _MultipleAlbumsLoaded = False
                    peCover.Properties.NullText = "No Album Cover"
                End If

            Else
                LoadTag(pFieldName)
                _MultipleAlbumsLoaded = _FolderList.Count > 1
                peCover.Properties.NullText = "No Album Cover"
            End If

        End If
    End Sub

    Private Sub GetSelectedGridRows()
        _SelectedGridRows.Clear()
        ' Group rows have no data row behind them, so they are left out before the handles are
        ' turned into DataRows.
        _SelectedGridRows = _GridView.GetSelectedRows.Where(Function(x) Not _GridView.IsGroupRow(x)).ToList
        _SelectedRowList = Enumerable.Select(_SelectedGridRows, Function(x) _GridView.GetDataRow(x)).ToList()
        _FolderList = New List(Of String)(_SelectedRowList.Select(Function(x) x("Folder").ToString).Distinct)
    End Sub

    ''' <summary>
    ''' Loads one row given by handle instead of reading the grid's selection. It replaces the
    ''' selection with that single handle and also loads that row's cover and folder.
    ''' </summary>
    Public Sub LoadTagsFromGridRow(pRowHandle As Integer)
        If Not isSavingChangesToGrid Then
            If Not _GridView.IsGroupRow(pRowHandle) Then
                If _SelectedGridRows.Count > 0 Then
                    _SelectedGridRows.Clear()
                End If
                _SelectedGridRows.Add(pRowHandle)
                _SelectedRowList = New List(Of DataRow) From {_GridView.GetDataRow(pRowHandle)}
                'Update the Tag Editor Fields from the Grid
                For Each col As GridColumn In _GridView.Columns
                    If Not col.ReadOnly Then
                        LoadTag(col.FieldName)
                    End If
                Next
                peCover.Properties.NullText = "No Album Cover"
                _CoverImageChanged = False
                _MultipleAlbumsLoaded = False
                ' The Folder cell becomes the starting folder for the cover browse dialog.
                _LastFolderSelected = _GridView.GetRowCellValue(pRowHandle, "Folder")
                '' Get the Cover from the Row into the PictureEdits Image value
                _CoverArtImage = modUtils.GetByteArray(_GridView.GetRowCellValue(pRowHandle, "Cover"))
                If _CoverArtImage IsNot Nothing Then
                    peCover.Image = modTagging.GetImageFromByteArray(_CoverArtImage)
                Else
                    peCover.Image = Nothing
                End If
                If peCover.Image IsNot Nothing Then
                    ' Shows height first, then width, then size. For example, a 600 wide by 500
                    ' tall image reads "500x600" followed by the formatted byte count.
                    lblArtInfo.Text = peCover.Image.Size.Height & "x" & peCover.Image.Size.Width & "  " & FormatBytesSize(_CoverArtImage.Length)
                Else
                    lblArtInfo.Text = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the control mapped to one column. With several rows selected, it gives the control the
    ''' list of distinct values. With one row, it sets the value directly.
    ''' </summary>
    Private Sub LoadTag(pFieldName As String)
        'All Errors handled in a custom Pipeline Error Service at the Form Level
        Dim IsNumeric As Boolean = False
        Dim Pfn As String = pFieldName
        Dim ValueList As List(Of String) = Nothing
        ' With nothing selected, the controls are left as they are.
        If _SelectedGridRows.Count = 0 Then Exit Sub
        If _FieldControlsFileldNameKey.ContainsKey(Pfn) Then
            ' Keeps SaveTagToGrid from writing these assignments back to the grid. It is reset
            ' after the Try, so even a caught error does not leave the editor stuck in loading.
            IsLoading = True
            Try
                Dim ddtb As uctrlDropdownTextbox = Me.Controls(_FieldControlsFileldNameKey(Pfn))
                If _SelectedGridRows.Count > 1 Then
                    '--Aggregate the values through the grid selection values in the Grid and 
                    'Populate the Value List in the Dropdwon Textbox
                    'Skip the Musicbrainz Tags
                    If gUsePropercaseTags And Not Pfn.StartsWith("MUSICBRAINZ") Then
                        ' ToProper runs before Distinct, so values that ToProper maps to the same
                        ' text collapse into one list entry.
                        ValueList = New List(Of String)(_SelectedRowList.Select(Function(x) ToProper(x(Pfn).ToString)).Distinct)
                    Else
                        ValueList = New List(Of String)(_SelectedRowList.Select(Function(x) x(Pfn).ToString).Distinct)
                    End If

                    If ValueList IsNot Nothing Then
                        ddtb.ValueList = ValueList
                    Else
                        ddtb.Value = ""
                    End If
                Else
                    '--Update Field from the Grid
                    'Apply the Proper Case Tags Here
                    'Skip the Musicbrainz Tags
                    If gUsePropercaseTags And Not Pfn.StartsWith("MUSICBRAINZ") Then
                        ddtb.Value = ToProper(modUtils.GetString(_GridView.GetRowCellValue(_SelectedGridRows(0), Pfn)))
                    Else
                        ddtb.Value = modUtils.GetString(_GridView.GetRowCellValue(_SelectedGridRows(0), Pfn))
                    End If
                End If
                'Clean Up All Numeric fields that are 0
                If (Pfn.StartsWith("Track") Or Pfn.StartsWith("Disc") Or Pfn = "Year") AndAlso Pfn <> "DiscSubTitle" Then
                    IsNumeric = True
                    If ddtb.Value = "0" Then
                        ddtb.Value = ""
                    End If
                End If
                ' In a single-line If, every statement after Then belongs to the If, so both
                ' settings apply only to numeric fields.
                If IsNumeric Then ddtb.NumericOnly = True : ddtb.cboText.Properties.AllowNullInput = True
            Catch ex As Exception
                XtraMessageBox.Show("Error in LoadTag for Feildname " & Pfn & ": " & ex.Message)
            End Try
            IsLoading = False
        End If
    End Sub

#End Region

#Region "Cover Art"

    ''' <summary>
    ''' Cover art can only be set for a single-folder selection. The browse dialog starts in the
    ''' folder of the first selected row.
    ''' </summary>
    Private Sub btnFindCover_Click(sender As Object, e As EventArgs) Handles btnFindCover.Click
        If _MultipleAlbumsLoaded Then
            XtraMessageBox.Show("Users can not set cover art while multiple Album rows are selected in the Grid")
            Exit Sub
        End If
        'Get the Last Folder Selected
        Try
            ' With no selected rows, the index throws and is ignored, which keeps the previously
            ' stored folder.
            _LastFolderSelected = _GridView.GetRowCellValue(_GridView.GetSelectedRows()(0), "Folder")
        Catch ex As Exception
        End Try
        _LastFolderSelected = modUtils.GetInitialDirectory(_LastFolderSelected)
        If _LastFolderSelected <> "" Then XtraOpenFile.InitialDirectory = _LastFolderSelected
        Try
            XtraOpenFile.Multiselect = False
            XtraOpenFile.Title = "Please select your Cover Art file"
            ' The filter only offers files named folder.jpg or cover.jpg.
            XtraOpenFile.Filter = "Cover Art Files (folder.jpg;cover.jpg)|folder.jpg;cover.jpg"
            If XtraOpenFile.ShowDialog() = DialogResult.OK Then
                If XtraOpenFile.FileName <> "" Then
                    If File.Exists(XtraOpenFile.FileName) Then
                        ' The bytes are copied out and a new image is built from them, so the file
                        ' image can be disposed at End Using and the file is not left locked.
                        Using img = Image.FromFile(XtraOpenFile.FileName)
                            _CoverArtImage = GetByteArrayFromImage(img)
                            peCover.Image = GetImageFromByteArray(_CoverArtImage)
                            _CoverImageChanged = True
                        End Using
                        Try
                            lblArtInfo.Text = peCover.Image.Size.Height & "x" & peCover.Image.Size.Width & "  " & FormatBytesSize(_CoverArtImage.Length)
                        Catch ex As Exception

                        End Try
                        ' Writes the new bytes to the Cover cell of every selected row.
                        SaveCoverToGrid()
                    End If
                End If
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the cover in the editor and marks it changed. SaveCoverToGrid then writes the empty
    ''' cover to the selected rows.
    ''' </summary>
    Private Sub btnRemoveCover_Click(sender As Object, e As EventArgs) Handles btnRemoveCover.Click
        peCover.Image = Nothing
        _CoverArtImage = Nothing
        _CoverImageChanged = True
        peCover.Properties.NullText = "No Album Cover"
        SaveCoverToGrid()
        lblArtInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Exits before the Try, so BeginUpdate and EndUpdate always come in pairs. The Finally ends
    ''' the batch update and clears the saving flag even when a write fails.
    ''' </summary>
    Public Sub SaveCoverToGrid()
        If _MultipleAlbumsLoaded Then
            XtraMessageBox.Show("Users can not set cover art while multiple Album rows are selected in the Grid")
            Exit Sub
        End If
        If _SelectedGridRows.Count = 0 Then Exit Sub
        Try
            'Updates only when the EndEdit happens
            isSavingChangesToGrid = True
            _GridView.BeginUpdate()
            For Each iRow As Integer In _SelectedGridRows
                _GridView.SetRowCellValue(iRow, "Cover", modUtils.GetByteArray(_CoverArtImage))
            Next
        Catch ex As Exception
            XtraMessageBox.Show("Error in SaveCoverToGrid: " & ex.Message)
        Finally
            _GridView.EndUpdate()
            isSavingChangesToGrid = False
        End Try
    End Sub

    ''' <summary>
    ''' Divides by 1024 while the rounded quotient is still at least 1. For example, 1536 gives 1.5,
    ''' then 0.0015 rounds to 0, so the result is "1.5kB". Decimal rounding is to even, so 512 bytes
    ''' (0.5) stays "512.0Bytes" while 600 bytes (0.586 rounds to 1) becomes "0.6kB". The n1 format
    ''' gives one decimal with culture-specific separators and no space before the unit.
    ''' </summary>
    Private Function FormatBytesSize(bytes As Long) As String
        Dim scaleIndex As Integer = 0
        Dim scales As String() = {"Bytes", "kB", "MB", "GB", "TB", "PB"}
        Dim nformat As Decimal = CDec(bytes)
        While Math.Round(Decimal.Divide(nformat, 1024)) >= 1
            nformat = Decimal.Divide(nformat, 1024)
            scaleIndex += 1
        End While

        Return String.Format("{0:n1}{1}", nformat, scales(scaleIndex))
    End Function

#End Region

#Region "Other TagEditor Events"

    Private Sub peCover_ImageChanged(sender As Object, e As EventArgs)
        If peCover.Image IsNot Nothing Then
            peCover.BorderStyle = BorderStyles.NoBorder
        End If
    End Sub

    ''' <summary>
    ''' Toggle to update the Flac Tag to Proper Case from within the TagEditor.
    ''' </summary>
    Private Sub chkUsePropercaseTags_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsePropercaseTags.CheckedChanged
        ' Changes the global setting that LoadTag and SaveTagToGrid read on later loads and saves.
        ' Values already shown are not reformatted.
        gUsePropercaseTags = chkUsePropercaseTags.Checked
    End Sub

    ''' <summary>
    ''' Clear All Music Brainz Fields if the ArtistId is Double Clicked
    ''' </summary>
    Private Sub ddtbMBZArtistID_Load(sender As Object, e As EventArgs) Handles ddtbMBZArtistID.DoubleClicked
        ' A double-click on the artist ID blanks all four MusicBrainz fields at once.
        ddtbMBZAlbumArtistID.Value = ""
        ddtbMBZArtistID.Value = ""
        ddtbMBZAlbumID.Value = ""
        ddtbMBZReleaseGroupID.Value = ""
    End Sub

    ''' <summary>
    ''' Clear AlbumID if Double Clicked
    ''' </summary>
    Private Sub ddtbMBZAlbumID_DoubleClick(sender As Object, e As EventArgs) Handles ddtbMBZAlbumID.DoubleClicked
        ddtbMBZAlbumID.Value = ""
    End Sub

    ''' <summary>
    ''' Opens the most specific MusicBrainz page available: release group, then release, then album
    ''' artist, otherwise the search page. Shell execute hands the URL to the default browser.
    ''' </summary>
    Private Sub btnMBZ_Click(sender As Object, e As EventArgs) Handles btnMBZ.Click
        If ddtbMBZReleaseGroupID.Value <> "" Then
            Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/release-group/" & ddtbMBZReleaseGroupID.Value, .UseShellExecute = True})
        ElseIf ddtbMBZAlbumID.Value <> "" Then
            Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/release/" & ddtbMBZAlbumID.Value, .UseShellExecute = True})
        ElseIf ddtbMBZAlbumArtistID.Value <> "" Then
            Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/artist/" & ddtbMBZAlbumArtistID.Value, .UseShellExecute = True})
        Else
            Process.Start(New ProcessStartInfo() With {.FileName = "https://musicbrainz.org/search", .UseShellExecute = True})
        End If
    End Sub

    ''' <summary>
    ''' Writes the sending control's value into its column for every selected row. It does nothing
    ''' while loading or when there is no selection.
    ''' </summary>
    Private Async Sub SaveTagToGrid(ByVal sender As uctrlDropdownTextbox, e As EventArgs)
        If _SelectedGridRows.Count = 0 OrElse IsLoading = True Then Exit Sub
        Dim ddtb As uctrlDropdownTextbox = sender
        ' These two marker values are never written, so the grid keeps its individual per-row
        ' values.
        If ddtb.Value = "[multiple values]" Or ddtb.Value = "[mv]" Then Exit Sub
        isSavingChangesToGrid = True
        'Apply the Proper Case Tags Here here
        'Skip the Musicbrainz Tags
        Dim pFieldName As String = _FieldControlsControlNameKey(ddtb.Name)
        Try
            'Updates only when the EndEdit happens
            _GridView.BeginUpdate()
            For Each iRow As Integer In _SelectedGridRows
                'if changed change it in the grid selected values
                'Apply Propercase if Enabled and Not a Music Brainz Tag
                If gUsePropercaseTags And Not pFieldName.StartsWith("MUSICBRAINZ") Then
                    _GridView.SetRowCellValue(iRow, pFieldName, ToProper(ddtb.Value))
                Else
                    _GridView.SetRowCellValue(iRow, pFieldName, ddtb.Value)
                End If

                ' A change to Title or Artist recomputes the new file name for each affected row.
                If pFieldName = "Title" Or pFieldName = "Artist" Then
                    'This will Get the New NEWNAME Cell Value
                    UpdateTrackNewName(_GridView, iRow, _UseArtistInFileName, "")
                End If
            Next
            'Pause to Update the Grid and Yield to other Async Functions
            Await Task.Delay(1)
        Catch ex As Exception
            XtraMessageBox.Show("Error in SaveTagToGrid: " & ex.Message)
        Finally
            ' The Finally runs only after the awaited delay resumes. Until then the grid stays
            ' inside BeginUpdate and isSavingChangesToGrid stays true, so reload requests arriving
            ' during the delay are ignored.
            _GridView.EndUpdate()
            isSavingChangesToGrid = False
        End Try
    End Sub

#End Region

End Class
