' Reorders a 24-channel WAV's channels with an FFmpeg pan filter into a sibling ".temp.wav", and
' converts one row's file while updating a progress label. Both run blocking work on a
' long-running Task and await it, keeping the form responsive.
Imports System.IO

Partial Public Class frmAtmosEncode
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Remix for 24-channel WAV"
    Private Async Function Remix24ChannelWav(ByVal pInputFileName As String, ByVal pBitDepth As Integer) As Task(Of String)
        Dim outputFile As String = Path.ChangeExtension(pInputFileName, ".temp.wav")

        ' A stale output that cannot be removed aborts with an empty string.
        If Not DeleteFile(outputFile) Then
            Return ""
        End If

        ' Each cN=cM feeds output channel N from input M, e.g. output c0 takes input c6; c20–c23
        ' pass through.
        Dim panPan As String = "pan=24c|c0=c6|c1=c7|c2=c2|c3=c3|c4=c10|c5=c11|c6=c4|c7=c5|c8=c0|c9=c1|c10=c12|c11=c13|c12=c18|c13=c19|c14=c16|c15=c17"
        panPan += "|c16=c8|c17=c9|c18=c14|c19=c15|c20=c20|c21=c21|c22=c22|c23=c23"

        Dim rtArgs As String = ""
        ' 16 selects 16-bit PCM; any other depth writes 24-bit.
        If pBitDepth = "16" Then
            rtArgs = "-i """ & pInputFileName & """ -acodec pcm_s16le -af """ & panPan & """ """ & outputFile & """"
        Else
            rtArgs = "-i """ & pInputFileName & """ -acodec pcm_s24le -af """ & panPan & """ """ & outputFile & """"
        End If
        Dim lTask As Task = New Task(Sub() RunFFmpeg(rtArgs), TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask
        ' Success is judged only by the output existing.
        If File.Exists(outputFile) Then
            Return outputFile
        End If

        Return ""
    End Function

#End Region

    Private Async Function ConvetrMLPFileAsync(ByVal i As Integer, ByVal pRow As DataRow, ByVal pOfTotal As Integer) As Task(Of Integer)
        Dim lFullFilename As String = ""
        Dim lFolder As String = ""
        ' A null row leaves both paths empty, yet conversion still runs.
        If pRow IsNot Nothing Then
            Dim row As DataRow = pRow
            lFullFilename = Path.Combine(CStr(row.Item("Folder")), CStr(row.Item("FileName")))
            lFolder = CStr(row.Item("Folder"))
            row = Nothing
        End If
        Me.Label1.Text = "Processing file: " & i & " of " & pOfTotal
        Application.DoEvents()
        Dim lTask As Task = New Task(Sub() ConvertFileProcess(lFullFilename, lFolder, False), TaskCreationOptions.LongRunning)
        lTask.Start()
        Await lTask

        ' Returns 1 whatever the conversion did.
        Return 1
    End Function

    Private Async Sub frmDecoder_DecodingCompleted(ByVal pStatus As Boolean) Handles frmDecoder.DecodingCompleted
        Await Task.Delay(100)
    End Sub
End Class
