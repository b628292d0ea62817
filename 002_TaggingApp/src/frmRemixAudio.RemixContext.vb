Imports DevExpress.XtraEditors

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The per-file remix operations, placing output as the output option chosen for this run and
    ''' inverting the channels ticked for phase inversion.
    ''' </summary>
    Private ReadOnly Property _DSPOptions As DSPOptions
        Get
            Return New DSPOptions(_BackUpParentFolder, _ChannelsSelectedToInvert)
        End Get
    End Property

    ''' <summary>The input channels the user-defined matrix reads.</summary>
    Private ReadOnly Property InputDisplay As List(Of Integer)
        Get
            Return _UserDefinedInputChannelsList
        End Get
    End Property

    ''' <summary>Shows the percent done of the current file in LabelProgress.</summary>
    Private ReadOnly Property FileProgress As Action(Of Integer)
        Get
            Return Sub(pPercent As Integer)
                       Try
                           LabelProgress.BeginInvoke(Sub() LabelProgress.Text = pPercent & "%")
                       Catch ex As Exception
                       End Try
                   End Sub
        End Get
    End Property

    ''' <summary>The user-defined matrix (pan expression) from the remix definition screen.</summary>
    Private ReadOnly Property RemixType As String
        Get
            Return _UserDefinedRemixChannelsList
        End Get
    End Property

    ''' <summary>
    ''' Adds a new record to the source list (UI thread), or refreshes the grid when the row is
    ''' already in it.
    ''' </summary>
    Private Sub UpdateGrid1(pDataRow As DataRow)
        If pDataRow Is Nothing Then Exit Sub
        If pDataRow.RowState = DataRowState.Detached Then mdtSources.Rows.Add(pDataRow)
        GridView1.RefreshData()
        Label1.Text = CStr(GridView1.DataRowCount) & " files to convert"
        btnClear.Enabled = GridView1.DataRowCount > 0
        btnConvert.Enabled = GridView1.DataRowCount > 0
    End Sub
End Class
