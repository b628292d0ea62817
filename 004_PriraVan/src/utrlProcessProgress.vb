''' <summary>
''' Shows a process name and a percentage progress bar. UpdateProgress stores the value, raises
''' ProgressChanged and posts the bar update to the UI thread. A double-click on the name raises
''' CancelProcess and also opens the folder in Explorer when the name is a path to an existing
''' directory.
''' </summary>
Public Class utrlProcessProgress

    Public Event CancelProcess()
    Public Event ProgressChanged(pvalue As Integer)

    Private _Progress As Integer = 0
    ReadOnly Property Progress As Integer
        Get
            Return _Progress
        End Get


    End Property


    ''' <summary>
    ''' Hidden keeps the designer from writing this value into generated code, because it lives only
    ''' in the label.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Property ProcessName As String
        Get
            Return lblFileName.Text
        End Get
        Set

            lblFileName.Text = Value
        End Set
    End Property


    Public Sub UpdateProgress(pValue As Integer)

        ' Values above 100 are dropped entirely, and negative values are not filtered.
        If pValue > 100 Then Return
        _Progress = pValue
        RaiseEvent ProgressChanged(_Progress)

        ' BeginInvoke queues the update without waiting, so a worker thread can call this method.
        ProgressBarControl1.BeginInvoke(
            New Action(
            Sub()
                ProgressBarControl1.EditValue = pValue
                ProgressBarControl1.Invalidate()
            End Sub))


    End Sub
    Private Sub FileName_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lblFileName.MouseDoubleClick
        RaiseEvent CancelProcess()
    End Sub

    Private Sub lblFileName_DoubleClick(sender As Object, e As EventArgs) Handles lblFileName.DoubleClick
        Try

            ' A name that is not a valid path throws here, and the catch reports it in a message
            ' box.
            Dim outfile As New System.IO.FileInfo(lblFileName.Text)
            If IO.Directory.Exists(outfile.DirectoryName) Then
                Process.Start("explorer.exe", outfile.DirectoryName)

            End If
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in getting folder name: " & vbCrLf & ex.Message)
        End Try
    End Sub
End Class
