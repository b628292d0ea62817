' Lets the user paste a list of track lines from the clipboard, clean each line with modUtils
' helpers or by removing a user-entered string, and copy the result back to the clipboard. The
' configuration manager created in the constructor restores the form's saved settings on Load, and
' writes and persists them again on FormClosing. Close returns Cancel and clears the clipboard,
' while a successful copy returns OK.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports VelsaVo

Public Class frmRichTextConvertAndEdit
    Sub New(Optional pMode As String = "")
        ' Required by the Windows Form Designer.
        InitializeComponent()

        ' Get the configuration manager
        ConfigManager = Global.TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    ''' <summary>
    ''' Assigned in the constructor, so it is ready before the Load and FormClosing handlers use it.
    ''' </summary>
    Dim ConfigManager As Global.TaggingApp.IsolatedStorage.ConfigurationManager

    Protected Overrides ReadOnly Property ShowMode As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Private Sub frmRichTextConvertAndEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
    End Sub

    Public Sub formClose() Handles Me.FormClosing
        ' Settings are written into the manager first so that Persist saves this form's current
        ' values.
        ConfigManager.WriteFormSettings(Me)
        ConfigManager.Persist()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' This clears whatever is on the clipboard, including text the user copied before opening
        ' the form.
        Clipboard.Clear()
        Me.Close()
    End Sub

    Private Sub btnCopyTracks_Click(sender As Object, e As EventArgs) Handles btnCopyTracks.Click

        Try
            Clipboard.SetText(MemoEdit1.Text)
            ' OK is set only after SetText succeeds.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("The text could not be copied to the clipboard: " & ex.Message, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' On failure the warning is shown and the form stays open, so the user can retry.
            Exit Sub
        End Try

        Me.Close()

    End Sub

    Private Sub RemoveLeadingNumbersLocal()
        Try
            ' An empty editor is left untouched.
            If MemoEdit1.Lines.Length = 0 Then
                Exit Sub
            End If

            Dim TempText As String() = MemoEdit1.Lines
            For i As Integer = 0 To TempText.Count - 1
                TempText(i) = modUtils.RemoveLeadingNumbers(TempText(i))
            Next

            ' The edited array is assigned back to Lines so the editor shows the cleaned lines.
            MemoEdit1.Lines = TempText
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RemoveTrailingNumbers()
        Try
            If MemoEdit1.Lines.Length = 0 Then
                Exit Sub
            End If

            Dim TempText As String() = MemoEdit1.Lines
            For i As Integer = 0 To TempText.Count - 1
                TempText(i) = modUtils.RemoveTrailingDigits(TempText(i))
            Next

            ' Same per-line pattern as leading-number removal, using modUtils.RemoveTrailingDigits
            ' on each line.
            MemoEdit1.Lines = TempText
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bbRemoveLeadingNumbers_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbRemoveLeadingNumbers.ItemClick
        Call RemoveLeadingNumbersLocal()
    End Sub


    Private Sub bbRemoveTraingNumbers_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbRemoveTraingNumbers.ItemClick
        Call RemoveTrailingNumbers()
    End Sub


    Private Sub bbRemoveText_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbRemoveText.ItemClick
        If bbEditUserDefined.EditValue <> "" Then
            ' Replace works on the whole text, so every occurrence is removed, even across line
            ' breaks; for example " (Live)" is stripped from each line that contains it.
            MemoEdit1.Text = MemoEdit1.Text.Replace(CStr(bbEditUserDefined.EditValue), "")
        Else
            DevExpress.XtraEditors.XtraMessageBox.Show("Please enter or copy text into the User Text below and try again", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbPasteTracks.ItemClick
        If Clipboard.ContainsText Then
            Dim tempClipboard As String

            ' The clipboard is read as Unicode text.
            tempClipboard = Clipboard.GetText(TextDataFormat.UnicodeText)

            ' Clipboard text that is present but empty gets the same warning as no text at all.
            If tempClipboard.Length > 0 Then
                ' The pasted text replaces the existing content rather than being appended, after
                ' passing through modUtils.RemoveLeadingNumbersIfAllTextStartWithANumber.
                MemoEdit1.Text = modUtils.RemoveLeadingNumbersIfAllTextStartWithANumber(tempClipboard)
                MemoEdit1.Refresh()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Clipboard does not contain text (list of file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Else
            DevExpress.XtraEditors.XtraMessageBox.Show("Clipboard does not contain text (list of file names)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub bbRemoveBracketedText_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbRemoveBracketedText.ItemClick
        Try
            If MemoEdit1.Lines.Length = 0 Then
                Exit Sub
            End If

            Dim TempText As String() = MemoEdit1.Lines
            For i As Integer = 0 To TempText.Count - 1
                ' Each line goes through modUtils.RemoveBracketedText on its own, then the array
                ' is written back as in the other cleaning methods.
                TempText(i) = modUtils.RemoveBracketedText(TempText(i))
            Next

            MemoEdit1.Lines = TempText
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MemoEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles MemoEdit1.EditValueChanged
        ' The label is recomputed on every edit from the number of lines; for example, three lines
        ' show "No. of Tracks: 3".
        lblNoOfLines.Text = "No. of Tracks: " & MemoEdit1.Lines.Length
    End Sub
End Class
