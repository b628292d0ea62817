' Searches and replaces text in a DevExpress GridView that the caller passes in. Find goes through
' the columns in order and, within each column, through the rows below the focused row. It moves
' focus to the first cell whose display text matches the chosen match mode. Replace All visits
' every data row and rewrites the matching cells in editable columns, with grid repainting
' suspended. Form settings are restored on load, then written and persisted on closing, through a
' configuration manager keyed by the product name.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports TaggingApp.IsolatedStorage

Public Class frmGridFindAndReplace
    Private ConfigManager As ConfigurationManager
    Private _Gridview As GridView
    ''' <summary>
    ''' Set by the caller through CurrentGridColumnName and used as a column key; it starts as "*".
    ''' </summary>
    Private _CurrentGridColumnName As String = "*"


    Public Sub New(pGridview As GridView)

        ' This call is required by the designer.
        InitializeComponent()

        ' The same manager instance is used to read settings on load and to write them on closing.
        ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
        _Gridview = pGridview

        ' Add any initialization after the InitializeComponent() call.
        Me.cboSearchIn.Text = "All Columns"
        Me.cboMatch.Text = "Any Part of Field"

    End Sub

    Public WriteOnly Property CurrentGridColumnName As String
        Set(value As String)
            _CurrentGridColumnName = value
        End Set
    End Property

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get

    End Property


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ConfigManager.ReadFormSettings(Me, False)
    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        ' An empty search leaves the focus where it is.
        If Me.cboFindText.Text = "" Then Return
        If Me.cboSearchIn.Text = "All Columns" Then
            ' Columns are searched one at a time, so an earlier column wins even if its match is
            ' further down. With focus on row 3, a match in column A at row 10 is chosen over one
            ' in column B at row 4.
            For Each lColumn In Me._Gridview.Columns
                If FindNextString(Me.cboFindText.Text, lColumn) = True Then Return
            Next
        ElseIf Me.cboSearchIn.Text = "Current Column" Then
            Try
                Dim lColumn = Me._Gridview.Columns(Me._CurrentGridColumnName)
            Catch ex As Exception
                XtraMessageBox.Show("Error Current Grid Column not set", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        Me._CurrentGridColumnName = "Curre"
    End Sub

    Private Sub btnReplaceAll_Click(sender As Object, e As EventArgs) Handles btnReplaceAll.Click
        Dim lTempArray As New ArrayList
        For i = 0 To Me._Gridview.DataRowCount - 1

            lTempArray.Add(Me._Gridview.GetDataRow(i))
        Next
        Try
            ' BeginUpdate stops repainting while every row is rewritten. The Finally block makes
            ' sure EndUpdate runs even if a replacement throws, so the grid is not left frozen.
            Me._Gridview.BeginUpdate()
            For i = 0 To Me._Gridview.DataRowCount - 1
                FindStringAndReplace(Me.cboFindText.Text, i)
            Next
        Finally
            Me._Gridview.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Compares each cell's display text, so formatted values are matched as shown. It returns
    ''' False only for an empty search and True otherwise, whether or not anything changed.
    ''' </summary>
    Private Function FindStringAndReplace(pSearchText As String, pRowHandle As Integer) As Boolean
        If pSearchText = "" Then Return False
        For Each lColumn In Me._Gridview.Columns
            ' Read-only columns are never rewritten.
            If Not lColumn.ReadOnly Then
                Dim lString = modUtils.GetString(Me._Gridview.GetRowCellDisplayText(pRowHandle, lColumn))
                ' Empty cells cannot match in any mode.
                If lString <> "" Then
                    Select Case Me.cboMatch.Text.Trim
                        Case "Any Part of Field"
                            If lString.ToString.Contains(pSearchText) Then
                                ' Replace changes every occurrence, case-sensitively: "ab-ab" with
                                ' find "ab" and replacement "x" becomes "x-x".
                                UpdateCellValue(pRowHandle, lColumn, lString.Replace(pSearchText, Me.cboReplaceWith.Text))
                            End If
                        Case "Whole Field"
                            If lString.ToString = pSearchText Then
                                UpdateCellValue(pRowHandle, lColumn, Me.cboReplaceWith.Text)
                            End If
                        Case "Starts With"
                            If lString.ToString.StartsWith(pSearchText) Then
                                ' Only the matched prefix is swapped: "TagOne" with find "Tag" and
                                ' replacement "Label" becomes "LabelOne".
                                UpdateCellValue(pRowHandle, lColumn, Me.cboReplaceWith.Text & lString.Substring(pSearchText.Length))
                            End If
                        Case "Ends With"
                            If lString.ToString.EndsWith(pSearchText) Then
                                ' Only the matched suffix is swapped: "file.txt" with find ".txt"
                                ' and replacement ".csv" becomes "file.csv".
                                UpdateCellValue(pRowHandle, lColumn, lString.Substring(0, lString.Length - pSearchText.Length) & Me.cboReplaceWith.Text)
                            End If
                    End Select
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The value is trimmed before it is written. Any exception from SetRowCellValue is discarded,
    ''' so a cell that rejects the value does not stop the Replace All loop.
    ''' </summary>
    Private Sub UpdateCellValue(i As Integer, pColumn As DevExpress.XtraGrid.Columns.GridColumn, pNewValue As String)
        Try
            Me._Gridview.SetRowCellValue(i, pColumn, pNewValue.Trim)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starting one row after the focused row means repeated Find clicks move forward; the search
    ''' does not wrap to the top. On a match it focuses the row and column and returns True.
    ''' </summary>
    Private Function FindNextString(pSearchText As String, pColumn As DevExpress.XtraGrid.Columns.GridColumn) As Boolean
        Dim lCurrentRowHandle = Me._Gridview.FocusedRowHandle
        For i = lCurrentRowHandle + 1 To Me._Gridview.DataRowCount
            Dim lString = modUtils.GetString(Me._Gridview.GetRowCellDisplayText(i, pColumn))
            If lString <> "" Then
                Select Case Me.cboMatch.Text.Trim
                    Case "Any Part of Field"
                        If lString.ToString.Contains(pSearchText) Then
                            Me._Gridview.FocusedRowHandle = i
                            Me._Gridview.FocusedColumn = pColumn
                            Return True
                        End If
                    Case "Whole Field"
                        If lString.ToString = pSearchText Then
                            Me._Gridview.FocusedRowHandle = i
                            Me._Gridview.FocusedColumn = pColumn
                            Return True
                        End If
                    Case "Starts With"
                        If lString.ToString.StartsWith(pSearchText) Then
                            Me._Gridview.FocusedRowHandle = i
                            Me._Gridview.FocusedColumn = pColumn
                            Return True
                        End If
                    Case "Ends With"
                        If lString.ToString.EndsWith(pSearchText) Then
                            Me._Gridview.FocusedRowHandle = i
                            Me._Gridview.FocusedColumn = pColumn
                            Return True
                        End If
                End Select
            End If
        Next
        Return False
    End Function

    Private Sub frmGridFindAndReplace_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are written first so that Persist saves the values just captured from this
        ' form.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

End Class
