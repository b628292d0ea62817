' Shows a small dialog for editing one clsListBoxTMDBdata tag record, or for creating a new one
' when the caller passes a record whose TagName is one of three marker strings. The constructor
' picks the mode, sets the creation flags and builds one uctrlXMLtag field per value inside a
' layout group placed in GroupControl2. On Save, the field values are copied back into the record
' by their position in the group. The record is then handed back through TagSaved for edits or
' TagCreated for new tags, and the form closes.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout

Public Class frmNFOTagEditor
    ''' <summary>
    ''' Raised when an existing tag is saved; the record is the same object the caller passed in,
    ''' changed in place.
    ''' </summary>
    Public Event TagSaved(NFOTagSaved As clsListBoxTMDBdata)
    Public Event TagCreated(NFOTagSaved As clsListBoxTMDBdata)

    ''' <summary>
    ''' Record the form edits; set once in the constructor and written by Save.
    ''' </summary>
    Private _Tag As clsListBoxTMDBdata = Nothing
    Private _group1 As LayoutControlGroup = New LayoutControlGroup
    ''' <summary>
    ''' Most recently added layout item, used as the anchor when placing the next one.
    ''' </summary>
    Private _LastItem1 As LayoutControlItem
    ''' <summary>
    ''' Creation flags chosen by the constructor; Save reads them to decide which slots to fill and
    ''' which event to raise.
    ''' </summary>
    Private _CreatingNewArtistTag As Boolean = False
    Private _CreatingNewSimpleTag As Boolean = False
    Private _CreatingNewGenreTag As Boolean = False

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Public Sub New(Optional pTag As clsListBoxTMDBdata = Nothing)
        InitializeComponent()

        'checks
        Dim _tmpcl As clsListBoxTMDBdata
        ' Marker names select a creation mode. The performer and simple markers swap in a fresh
        ' record, while the genre marker renames the caller's own record to genre and keeps it.
        If pTag Is Nothing Then
            _Tag = pTag
        ElseIf pTag.TagName = "-creating performer tag-" Then
            _CreatingNewArtistTag = True
            _tmpcl = New clsListBoxTMDBdata
            _tmpcl.TagName = "Performer"
            _tmpcl.TagValue = ""
            _tmpcl.TagName2 = "role"
            _tmpcl.TagValue2 = ""
            _tmpcl.TagName3 = "thumb"
            _tmpcl.TagValue3 = ""
            _Tag = _tmpcl
        ElseIf pTag.TagName = "-creating simple tag-" Then
            _CreatingNewSimpleTag = True
            _tmpcl = New clsListBoxTMDBdata
            _tmpcl.TagName = ""
            _tmpcl.TagValue = ""
            _Tag = _tmpcl
        ElseIf pTag.TagName = "-creating genre" Then
            _CreatingNewGenreTag = True
            pTag.TagName = "genre"
            _Tag = pTag
        Else
            _Tag = pTag
        End If

        Dim lcSearchParameters As New LayoutControl

        Try
            lcSearchParameters.Dock = DockStyle.Fill
            GroupControl2.Controls.Add(lcSearchParameters)
            GroupControl2.Visible = True
            lcSearchParameters.Root.GroupBordersVisible = False
            _group1 = New LayoutControlGroup
            _group1.Name = "GroupDetails"
            ' The designer's UctrlXMLtag1 stays hidden; it only lends its Anchor to the fields
            ' made in AddNewFileControl.
            UctrlXMLtag1.Visible = False
        Catch ex As Exception

        End Try

        lcSearchParameters.BeginUpdate()
        Try

            ' These checks read pTag, not _Tag. The performer and simple markers are still on pTag
            ' and reach their own branches. A genre marker was already renamed to genre above, so
            ' it falls to the final Else. With no pTag the group stays empty.
            If pTag IsNot Nothing Then

                If pTag.TagName.ToLower = "performer" Then
                    _group1.Text = "Performer"
                    AddTag("name", pTag.TagValue)
                    AddTag("role", pTag.TagValue2)
                    AddTag("thumb", pTag.TagValue3)
                    Me.Height = 230
                    Me.Width = 480

                ElseIf pTag.TagName.ToLower = "-creating performer tag-" Then
                    _group1.Text = "Creating a New Permormer Tag"
                    AddTag("name", "")
                    AddTag("role", "")
                    AddTag("thumb", "")
                    Me.Height = 230
                    Me.Width = 480

                ElseIf pTag.TagName.ToLower = "plot" Then
                    _group1.Text = "Tag"
                    AddTag(pTag.TagName, pTag.TagValue)
                    Me.Height = 300
                    Me.Width = 600

                ElseIf pTag.TagName.ToLower = "-creating simple tag-" Then
                    _group1.Text = "Creating a New Tag"
                    AddTag("Tag Name", "")
                    AddTag("Value", "")
                    Me.Height = 180
                    Me.Width = 480

                Else
                    _group1.Text = "Tag"
                    AddTag(pTag.TagName, pTag.TagValue)
                    ' Values over 130 characters get a taller form.
                    If pTag.TagValue.Length > 130 Then
                        Me.Height = 275
                        Me.Width = 480
                    Else
                        Me.Height = 180
                        Me.Width = 480
                    End If
                End If
            End If
        Finally
            ' Runs even if building the fields throws, so the group is always attached and the
            ' update batch closed.
            lcSearchParameters.Root.Add(_group1)
            lcSearchParameters.EndUpdate()

        End Try

        Me.Invalidate()
    End Sub

    Private Sub AddTag(pTagName As String, pTagValue As String)
        AddNewFileControl(pTagName, pTagValue)
        Application.DoEvents()
    End Sub

    Private Function AddNewFileControl(ByVal pTagName As String, pTagValue As String) As uctrlXMLtag
        ' Item count before adding, used for the control name and for placement.
        Dim _count As Integer = _group1.Items.Count
        Dim li As LayoutControlItem = _group1.AddItem()

        Dim UctrlXMLtag1 As New uctrlXMLtag
        UctrlXMLtag1.Name = "TextEdit" & _count
        UctrlXMLtag1.Anchor = Me.UctrlXMLtag1.Anchor
        UctrlXMLtag1.TagName = pTagName
        UctrlXMLtag1.TagValue = pTagValue
        li.Text = pTagName
        li.Control = UctrlXMLtag1

        ' Values under 130 characters cap the item at 20 pixels high; longer ones may grow to 200.
        If pTagValue.Length < 130 Then
            li.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
            li.MaxSize = New Size(0, 20)
        Else
            li.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
            li.MaxSize = New Size(0, 200)
        End If

        ' Only the third item onward is moved below the previous one. For a performer tag, name
        ' and role (counts 0 and 1) keep the default placement and thumb (count 2) goes under
        ' role.
        If _count > 1 Then li.Move(_LastItem1, DevExpress.XtraLayout.Utils.InsertType.Bottom)
        _LastItem1 = li
        Return UctrlXMLtag1
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            ' Fields are matched to record slots by their position in _group1.Items, in the order
            ' AddTag added them: first, second, third.
            Dim _Count As Integer = 1
            If _CreatingNewSimpleTag Then
                For Each item As LayoutControlItem In _group1.Items
                    Dim ct As uctrlXMLtag = CType(item.Control, uctrlXMLtag)
                    ' For a new simple tag the first field becomes the name and the second the
                    ' value, and the secondary slots are cleared.
                    If _Count = 1 Then
                        _Tag.TagName = ct.TagValue
                        _Tag.TagValue = ""
                    ElseIf _Count = 2 Then
                        _Tag.TagValue = ct.TagValue
                        _Tag.TagName2 = ""
                        _Tag.TagValue2 = ""
                    ElseIf _Count = 3 Then
                        _Tag.TagValue3 = ct.TagValue
                    End If
                    _Count += 1
                Next

            Else
                For Each item As LayoutControlItem In _group1.Items
                    Dim ct As uctrlXMLtag = CType(item.Control, uctrlXMLtag)
                    If _Count = 1 Then
                        _Tag.TagValue = ct.TagValue
                    ElseIf _Count = 2 Then
                        _Tag.TagValue2 = ct.TagValue
                    ElseIf _Count = 3 Then
                        _Tag.TagValue3 = ct.TagValue
                    End If
                    _Count += 1
                Next
            End If

            If _CreatingNewArtistTag = True Or _CreatingNewGenreTag = True Then
                RaiseEvent TagCreated(_Tag)

            ElseIf _CreatingNewSimpleTag = True Then
                ' These four names, matched case-sensitively, are created without asking; any
                ' other name needs a Yes on the warning.
                If _Tag.TagName = "tag" Or _Tag.TagName = "genre" Or _Tag.TagName = "director" Or _Tag.TagName = "studio" Then
                    RaiseEvent TagCreated(_Tag)
                Else
                    If XtraMessageBox.Show("You should not create multipe tags with this tag name." & vbNewLine &
                       vbNewLine &
                       "Are you sure you want to Create this tag?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                        ' Answering No leaves the form open with the record already updated.
                        Exit Sub
                    End If

                    RaiseEvent TagCreated(_Tag)
                End If

            Else
                RaiseEvent TagSaved(_Tag)
            End If

            ' Any exception above is swallowed, so in that case this is skipped and the form stays
            ' open.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
