' A modal picker for user-defined channel mapping files. The caller assigns MappingsList, shows
' the form, and reads SelectedMapping once DialogResult is OK. A click, a double-click or the
' select button all take the list box index as the position in _MappingsList, so the list box
' order must match the list. Delete removes the file under gAppDataPath and the entry, then
' rebinds the list box.
Imports System.IO
Imports DevExpress.XtraEditors

Public Class frmSelectUserDefChannelMapping
    Dim _MappingsList As New List(Of clsUserMappingFile)
    Dim _SelectedMapping As clsUserMappingFile = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lbxArtists.MultiColumn = False
        Me.lbxArtists.AllowHtmlDraw = True
        Me.lbxArtists.ItemAutoHeight = True
    End Sub

    Private Sub frmSelectUserDefChannelMapping_Load(sender As Object, e As EventArgs) Handles Me.Load
        btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Binds the given list with MappingName as the display text; the select button is enabled only
    ''' when there is at least one entry.
    ''' </summary>
    Public WriteOnly Property MappingsList As List(Of clsUserMappingFile)
        Set(value As List(Of clsUserMappingFile))
            _MappingsList = value
            lbxArtists.DataSource = _MappingsList
            lbxArtists.DisplayMember = "MappingName"

            If _MappingsList.Count > 0 Then
                btnSelect.Enabled = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stays Nothing until a mapping is chosen, and returns to Nothing after a delete.
    ''' </summary>
    Public ReadOnly Property SelectedMapping As clsUserMappingFile
        Get
            Return _SelectedMapping
        End Get
    End Property

    Private Sub lbxArtists_MouseClick(sender As Object, e As MouseEventArgs) Handles lbxArtists.MouseClick
        Try
            ' A click on empty space gives index -1, so ElementAt throws, the Catch takes over,
            ' and the delete button is left as it was.
            lbxArtists.SelectedIndex = lbxArtists.IndexFromPoint(New Point(e.X, e.Y))
            _SelectedMapping = _MappingsList.ElementAt(lbxArtists.SelectedIndex)
            If SelectedMapping IsNot Nothing Then
                btnDelete.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Chooses the mapping and accepts the dialog in one step.
    ''' </summary>
    Private Sub lbxTags_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lbxArtists.MouseDoubleClick
        Try
            lbxArtists.SelectedIndex = lbxArtists.IndexFromPoint(New Point(e.X, e.Y))
            _SelectedMapping = _MappingsList.ElementAt(lbxArtists.SelectedIndex)
            DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            _SelectedMapping = _MappingsList.ElementAt(lbxArtists.SelectedIndex)
            DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            Dim Selected As clsUserMappingFile = _MappingsList.ElementAt(lbxArtists.SelectedIndex)
            If Selected IsNot Nothing Then
                ' The file is deleted before the entry is removed, so if the deletion throws, the
                ' entry stays in the list.
                File.Delete(Path.Combine(gAppDataPath, Selected.FileName))
                _MappingsList.RemoveAt(lbxArtists.SelectedIndex)
                _SelectedMapping = Nothing
                ' Clearing the DataSource makes the list box reread the List, which does not
                ' report its own changes.
                lbxArtists.DataSource = Nothing
                lbxArtists.DataSource = _MappingsList
                lbxArtists.DisplayMember = "MappingName"
                If _MappingsList.Count = 0 Then
                    btnDelete.Enabled = False
                    btnSelect.Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

''' <summary>
''' Pairs the displayed mapping name with its file name, which is relative to gAppDataPath.
''' </summary>
Public Class clsUserMappingFile
    Property MappingName As String
    Property FileName As String

End Class
