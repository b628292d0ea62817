' Shows a merge output file as an editable output name above a vertical stack of per-input-file
' rows inside GroupControl1. LoadOutputFile copies the output name and folder, then for each input
' file records its name and calls AddNewFileControl. That method grows the row array by one,
' stacks the new row under the previous one and resizes the group box. Afterwards the control's
' own height is fitted to the group. SetError shows a message and icon, HasError reports whether a
' message is set, and adding a row clears the message text.
Imports DevExpress.XtraEditors
Public Class uctrlFileMergeList

    ''' <summary>
    ''' Starts empty so the first row gets index 0; the code here only appends rows.
    ''' </summary>
    Private mFileControls() As uctrlMergeFileInfo = {}
    Private _InputFileNames = New List(Of String)
    Private _RootFileName As String
    ''' <summary>
    ''' Bottom edge of the last stacked row plus a 4-pixel margin; it stays 0 until a row is added.
    ''' </summary>
    Private _Height As Integer = 0
    Private _FolderName As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property FileName() As String
        Get
            ' Returns the trimmed textbox text, so user edits are returned rather than the value
            ' stored in _RootFileName.
            Return txtOutputFileName.Text.Trim
        End Get
        Set(ByVal value As String)
            _RootFileName = value
            txtOutputFileName.Text = value
        End Set
    End Property
    Public Property FolderName() As String
        Get
            Return _FolderName
        End Get
        Set(ByVal value As String)
            _FolderName = value
        End Set
    End Property
    Public ReadOnly Property NoOfInputFiles() As Integer
        Get
            Try
                Return mFileControls.Count
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property HasError() As Boolean
        Get
            ' The error state is only the label text, so a blank or whitespace message counts as
            ' no error.
            If lblError.Text.Trim <> "" Then
                Return True
            End If
            Return False
        End Get
    End Property
    Private Function AddNewFileControl() As uctrlMergeFileInfo
        ' Expand the channel info array by one
        Dim i = mFileControls.Length
        lblError.Text = ""

        ReDim Preserve mFileControls(i)

        mFileControls(i) = New uctrlMergeFileInfo

        ' set the position and name of the channel info control
        With mFileControls(i)
            .Name = "mFile" & i.ToString
            .Parent = GroupControl1
            If mFileControls.Length < 2 Then
                .Left = 6
                .Top = 28
            Else
                .Left = 6
                ' Every step uses row 0's height, which assumes equal row heights; for example,
                ' rows 30 pixels high land at Top 28, 58 and 88.
                .Top = mFileControls(i - 1).Top + mFileControls(0).Height
            End If
            ' For example, a third row at Top 88 with height 30 gives _Height 122.
            _Height = mFileControls(i).Top + mFileControls(i).Height + 4
            GroupControl1.Height = _Height
            .Tag = i
            .Visible = True
        End With
        Me.Refresh()
        Application.DoEvents()

        ' Return a reference to the newly created channel info control
        Return mFileControls(i)
    End Function
    Public Function LoadOutputFile(ByVal pOutputFile As clsMergeOutputFile)
        Dim vChannelControl As uctrlMergeFileInfo = Nothing
        FileName = pOutputFile.OutputFileName
        FolderName = pOutputFile.FolderName
        For Each inputFile In pOutputFile.InputFiles
            ' Names and rows accumulate across calls, so loading a second output file appends to
            ' the existing list and rows.
            _InputFileNames.add(inputFile.FileName)
            vChannelControl = AddNewFileControl()
            vChannelControl.ChannelName = inputFile.ChannelName
            vChannelControl.ChannelNo = inputFile.ChannelNo
            vChannelControl.FileName = inputFile.FileName
            Application.DoEvents()
        Next

        If vChannelControl IsNot Nothing Then
            ' Resizing only happens when at least one input file produced a row; with no input
            ' files the control keeps its current size.
            Me.Height = GroupControl1.Top + _Height + 4
            GroupControl1.Height = _Height
        End If


        Me.Invalidate()
        Application.DoEvents()
        Return Nothing
    End Function

    Public ReadOnly Property InputFileNames As List(Of String)
        Get
            Return _InputFileNames
        End Get

    End Property
    Public Sub SetError(ByVal pErrorMsg As String)
        svgImageBoxError.Visible = True
        svgImageBoxError.BringToFront()
        lblError.Text = pErrorMsg
    End Sub


End Class
