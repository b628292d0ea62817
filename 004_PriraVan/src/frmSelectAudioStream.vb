' Shows audio streams in a read-only grid and lets the user pick one, either by double-clicking a
' row or by pressing Select. After the form closes, the caller reads the result from
' SelectedStream and SelectedStreamInfo. Before showing the form, the caller sets FileName,
' OutputFormat, StreamSelectMode and NoOfChapters, then AudioStreams, which fills the DataTable
' that the constructor bound to the grid. OutputFormat must come before NoOfChapters, because the
' NoOfChapters setter builds the info label from it. In CHANGEDEFAULT mode the labels change and
' rows marked "(Default" are shaded.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Public Class frmSelectAudioStream

    Private ConfigManager As IsolatedStorage.ConfigurationManager

    Private mAudioStreamList As List(Of clsAudioStream)
    ''' <summary>
    ''' Declared without As, so the field is typed Object and is accessed late-bound. The
    ''' constructor replaces it with the table that gets the columns and is bound to the grid.
    ''' </summary>
    Private mdtStreams = New DataTable
    ''' <summary>
    ''' -1 means no stream was chosen. Cancel sets it, and a double-click outside a row resets it.
    ''' Closing the window any other way leaves it unchanged.
    ''' </summary>
    Private mSelectedStream As Integer = -1
    Private mSelectedStreamInfo As String = ""
    Private mNoOfChapters As Integer = 0
    Private mOutputFormat As String = ""
    Private _StreamSelectMode As String = "SELECT"
    Private mFileName As String = ""

    Public ReadOnly Property SelectedStream As Integer
        Get
            Return mSelectedStream
        End Get
    End Property

    Public ReadOnly Property SelectedStreamInfo As String
        Get
            Return mSelectedStreamInfo
        End Get
    End Property

    Public WriteOnly Property FileName As String
        Set(value As String)
            mFileName = value
            Me.Text = "Select Audio Stream for File: " & value
        End Set
    End Property

    Public WriteOnly Property NoOfChapters As Integer
        Set(value As Integer)
            mNoOfChapters = value
            ' Builds the label from mOutputFormat, so OutputFormat must already be set. A later
            ' CHANGEDEFAULT mode setting overwrites this text.
            lblInfo.Text = "Selected Output: " & mOutputFormat & "  (File contains " & mNoOfChapters & " chapters)"
        End Set
    End Property

    Public WriteOnly Property OutputFormat As String
        Set(value As String)
            mOutputFormat = value
        End Set
    End Property

    Public WriteOnly Property StreamSelectMode As String
        Set(value As String)
            _StreamSelectMode = value
            ' Only CHANGEDEFAULT changes anything here; any other value keeps the select texts.
            ' GridView1_RowStyle also reads this mode.
            If value = "CHANGEDEFAULT" Then
                lblDefaultAudioStream.Visible = True
                lblDefaultStream.Visible = True
                Me.Text = "Change Default Stream to selected Audio Stream"
                lblInfo.Text = "All Audio Streams will remain from your Source MKV/MKA"
            End If
        End Set
    End Property

    Public Property AudioStreams As List(Of clsAudioStream)
        Get
            Return mAudioStreamList
        End Get
        Set(value As List(Of clsAudioStream))
            mAudioStreamList = value
            ' Rows are appended without clearing the table, so assigning the property twice
            ' duplicates them. Assigning Nothing throws when the loop starts.
            For Each oStream As clsAudioStream In mAudioStreamList
                ' A stream whose row cannot be built is skipped silently and the loop goes on to
                ' the next one.
                Try
                    Dim oRow As DataRow = mdtStreams.NewRow()
                    oRow("Stream") = oStream.StreamNo
                    oRow("StreamInfo") = oStream.StreamInfo
                    oRow("ChannelPositions") = oStream.ChannelPositions
                    mdtStreams.Rows.Add(oRow)
                    Application.DoEvents()
                Catch ex As Exception

                End Try
            Next
            GridView1.LayoutChanged()
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)

        ' Forces the grid to create its view so that the column lookups by name below find columns
        ' right after DataSource is assigned.
        GridControl1.ForceInitialize()
        mdtStreams = New DataTable
        With mdtStreams
            .Columns.Add("Stream", GetType(Integer))
            .Columns.Add("StreamInfo")
            .Columns.Add("ChannelPositions")
        End With
        GridControl1.DataSource = mdtStreams
        With Me.GridView1
            .Columns("Stream").Visible = False
            .Columns("StreamInfo").Caption = "Audio Stream"
            .Columns("Stream").Visible = True
            .Columns("ChannelPositions").Caption = "Channels"
            .Columns("ChannelPositions").Visible = True
        End With
        GridView1.OptionsView.ColumnAutoWidth = True

        GridView1.Columns("Stream").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

        GridView1.OptionsCustomization.AllowSort = False
        GridView1.OptionsBehavior.ReadOnly = True
        GridView1.OptionsBehavior.Editable = False
        Me.GridView1.Columns("Stream").Visible = False

        lblInfo.Text = ""
    End Sub

    Private Sub frmSelectAudioStream_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.GridView1.Columns("Stream").Visible = False
    End Sub

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return DevExpress.XtraEditors.FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmSelectAudioStream_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the closes that follow a selection or Cancel, so the form
        ' settings are always saved.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Sub DoRowDoubleClick(view As GridView, pt As Point)
        Try
            ' Hit-tests the click point, so only a click on a row body or a row cell counts as a
            ' choice.
            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = view.CalcHitInfo(pt)
            If info.InRow OrElse info.InRowCell Then
                mSelectedStream = GetInt(view.GetRowCellValue(info.RowHandle, "Stream"))
                mSelectedStreamInfo = GetString(view.GetRowCellValue(info.RowHandle, "StreamInfo"))
                Me.Close()
            Else
                mSelectedStream = -1
                XtraMessageBox.Show("You didn't select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub gridView1_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles GridView1.RowCellClick
        ' Only a left-button double-click on a data row (handle 0 or higher) selects a stream.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.RowHandle >= 0 Then
                If e.Clicks = 2 Then
                    DoRowDoubleClick(GridView1, e.Location)
                End If
            End If
        End If
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        If _StreamSelectMode = "CHANGEDEFAULT" Then
            Dim view As GridView = CType(sender, GridView)
            If e.RowHandle >= 0 Then
                Dim category As String = view.GetRowCellDisplayText(e.RowHandle, view.Columns("StreamInfo"))
                ' Case-sensitive match: a description containing "(Default)" is shaded
                ' CornflowerBlue, while one containing "(default)" is not.
                If category.Contains("(Default") Then e.Appearance.BackColor = Color.CornflowerBlue
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mSelectedStream = -1
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Try
            If GridView1.FocusedRowHandle < 0 Then
                XtraMessageBox.Show("You didn't select an Audio Stream", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' GetRow returns the bound DataRowView, and the cells are read from it late-bound
                ' by column name.
                Dim oRow = GridView1.GetRow(GridView1.FocusedRowHandle)
                mSelectedStream = GetInt(oRow("Stream"))
                mSelectedStreamInfo = GetString(oRow("StreamInfo"))
                Me.Close()
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
