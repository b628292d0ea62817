' Handles files dropped onto the remix grid by expanding dropped folders into supported audio
' files and reading each file's channel count and layout. A file gets a grid row only when that
' count suits the remix option flags currently set on the form. Once the drop is handled, the
' status label and action buttons are updated from the grid's total row count. A separate async
' wrapper runs the special remix, resample and re-encode work on a long-running task, so the UI
' thread is not blocked while it is awaited.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data.Common
Imports System.Runtime.CompilerServices

Partial Public Class frmRemixAudio
    Inherits DevExpress.XtraEditors.XtraForm

    Public Delegate Sub UpdateGridWithNewRecordEventHandler(pDataRow As DataRow)
    Public Delegate Sub UpdateLabel1EventHandler(pText As String)

    ''' <summary>
    ''' The work runs on its own task, and any exception it throws comes back at the Await. The
    ''' returned 1 is constant and says nothing about how the work went.
    ''' </summary>
    Private Async Function DoSpecialRemixResampleReencode(pFileName As String, pInputSamplingingRate As String, pOutputSamplingingRate As String, pInputChannels As String, pCompression As Integer) As Task(Of Integer)
        ' The task is built with New Task and then started so that creation options can be passed.
        ' LongRunning hints that the scheduler may give it a dedicated thread instead of a pool
        ' thread.
        Dim lTask As New Task(Sub() DoDoSpecialRemixResampleReencode(pFileName, pInputSamplingingRate, pOutputSamplingingRate, pInputChannels, pCompression), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
        lTask.Start()
        Await lTask
        Return 1
    End Function

    Private Async Sub gridControl1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles GridControl1.DragDrop
        Dim lGridView As DevExpress.XtraGrid.GridControl
        ' These locals are declared once per drop and passed to GetMediaInfo and GetArtistName for
        ' every file in the loop.
        Dim lArtistName As String = ""
        Dim lAlbumArtistName As String = ""
        Dim lAlbumName As String = ""
        Dim lTitle As String = ""
        Dim lDiscNumber As String = ""
        Dim lTrackNumber As String = ""
        Dim lSamplingFrequency As String = ""
        Dim lBitsPerSample As String = ""
        Dim lChannels As String = ""
        Dim lChannelMap As String = ""
        Dim lDuration As String = "" 'in seconds

        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then

                lGridView = TryCast(sender, DevExpress.XtraGrid.GridControl)

                Dim lHitTest = TryCast(lGridView.MainView, GridView).CalcHitInfo(lGridView.PointToClient(New Point(e.X, e.Y)))

                Dim lList As String() = e.Data.GetData(DataFormats.FileDrop)
                ' The extensions form one space-separated string, so " .m4a" is appended with a
                ' leading space, and only when downmixing multichannel to stereo.
                Dim lValidExtensions = mSupportedFileMediaTypesForProcessing
                If _RemixMCHtoStereo Then
                    lValidExtensions &= " .m4a"
                End If

                If lList.Length > 0 Then
                    ' Each dropped item is expanded as a folder. If that expansion finds matching
                    ' files, they take the item's place. Otherwise the dropped path is used as it is.
                    lList = GetFilesIfDraggedObjectsAreFolders(lList, lValidExtensions)
                End If

                ' The option check comes after folder expansion. Returning here skips the label
                ' and button updates below, so the form keeps its previous status.
                If CheckIfRemixOptionSelected() = False Then
                    Return
                End If

                GetNumberOfSourceChannelsToFind()

                Dim lFileInfo As FileInfo
                For Each lFile In lList

                    lFileInfo = New FileInfo(lFile)

                    ' The channel count and channel map come back as strings, so every rule below
                    ' compares them against text such as "4" or "6".
                    GetMediaInfo(lFileInfo, lDuration, lSamplingFrequency, lChannels, lChannelMap)

                    ' A file qualifies when any set option accepts its channel count. For example,
                    ' a 6-channel file is added when _InvertChannelPhase is set, but a 4-channel
                    ' file is not. For the user-defined remix, the configured input count is
                    ' turned into text, so 8 is compared as "8".
                    If (_AddSilentChannelToQuad And lChannels = "4") Or
                       (_AddSilentAddCandLFEToQuad And lChannels = "4") Or
                       (_RemoveSilentCentreChannel And lChannels = "5") Or
                       (_RemoveCentreAndSubChannels And lChannels = "6") Or
                       (_AddSilentCto5chFile And lChannels = "5") Or
                       (_AddSilentLFEto5chFile And lChannels = "5") Or
                       (_RemixTo5pt1From7pt1 And lChannels = "8") Or
                       (_InvertChannelPhase And lChannels = "6") Or
                       (_UserDefinedRemix And lChannels = _UserDefinedRemixNoOfInputChannels.ToString) Or
                       (_RefreshSilentChannels And (lChannels = "5" Or lChannels = "6")) Or
                       (_ConvertDTSFLACtoPCMFLAC And lChannels = "2") Or
                       (_RemixPenteo41Channels And lChannels = "6") Or
                       (_MoveQuadChannelsToRear And lChannels = "4") Or
                       (_QuadRearsToSLSR And lChannels = "4") Or
                       (_QuadRearsToBLBR And lChannels = "4") Or
                       (_DoRemixSpecial And (lChannels = "4" Or lChannels = "5" Or lChannels = "6")) Then

                        lArtistName = GetArtistName(lFileInfo.FullName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample)

                        AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample, lSamplingFrequency, lChannels, lChannelMap)

                        AddFolderToFoldersProcessed(lFileInfo)

                    ElseIf _RemixMCHtoStereo And (lChannels = "4" Or lChannels = "5" Or lChannels = "6" Or lChannels = "8") Then
                        lArtistName = GetArtistName(lFileInfo.FullName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample)

                        AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample, lSamplingFrequency, lChannels, lChannelMap)

                        AddFolderToFoldersProcessed(lFileInfo)

                    ElseIf (_5pt1RearsToSLSR And lChannels = "6" And lChannelMap <> "L R C LFE Ls Rs") Or (_5pt1SidesToBLBR And lChannels = "6" And lChannelMap <> "L R C LFE Lb Rb") Then
                        lArtistName = GetArtistName(lFileInfo.FullName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample)

                        AddRecordToGridView(Path.GetFileNameWithoutExtension(lFileInfo.Name), lFileInfo.Extension, lFileInfo.DirectoryName, lArtistName, lAlbumArtistName, lAlbumName, lTitle, lDiscNumber, lTrackNumber, lBitsPerSample, lSamplingFrequency, lChannels, lChannelMap)

                        AddFolderToFoldersProcessed(lFileInfo)

                    End If
                Next
            End If

            ' DataRowCount counts every row in the grid, including rows added by earlier drops,
            ' not just the files from this drop.
            If GridView1.DataRowCount = 1 Then
                Label1.Text = "1 file to process (You may add more)"
            ElseIf GridView1.DataRowCount = 0 Then
                Label1.Text = " No files match the rules for use by the selected Remic option"
            Else
                Label1.Text = GridView1.DataRowCount & " files to process (You may add more)"
            End If

            ' The buttons are only ever enabled here; nothing in this handler disables them when
            ' the count is zero.
            If GridView1.DataRowCount > 0 Then
                btnClear.Enabled = True
                btnRemove.Enabled = True
                btnConvert.Enabled = True 'Now we have at least one row in the gridControl1  you can process the file(s)
            End If

            ' Course way of ensuring the screen gets updated 
            Await Task.Delay(50)

        Catch ex As Exception
            ' Any exception stops the remaining files of this drop, while rows that were already
            ' added stay in the grid.
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

End Class
