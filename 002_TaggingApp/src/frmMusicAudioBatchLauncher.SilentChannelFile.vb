' Builds one row per audio file for the batch grid: MediaInfo supplies the channel description,
' SilentChannelChecker supplies the silent-channel result, and both go into mdtSources. The
' checker's stats call is awaited before the row is built, so its result is ready when the grid
' thread reads it.
Imports System.Collections.Concurrent
Imports System.Data.Common
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices

Imports System.Threading.Thread
Imports DevExpress.Utils.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraGrid.Views
Imports FlacLibSharp
Imports FanartTv.Models.v3
Imports MMHDatabase
Imports VelsaVo
Imports NAudio.Flac

Partial Public Class frmMusicAudioBatchLauncher
    Inherits XtraForm

    Private Async Function ProcessFile(pFileName As FileInfo) As Task(Of Boolean)
        Dim lChannels As String = ""

        Try
            Using oInfo As New MediaInfo(pFileName.FullName)
                ' Stays empty when MediaInfo fails, and the row is still added.
                lChannels = oInfo.Get_(StreamKind.Audio, 0, "Channel(s)", InfoKind.Text, InfoKind.Name)
            End Using

        Catch ex As Exception

        End Try

        ' Lets pending window messages run between the MediaInfo read and the longer channel
        ' check.
        Application.DoEvents()

        Dim SilentChecr As New SilentChannelChecker
        Await SilentChecr.GetAudioFileStats(pFileName.FullName)

        ' Control.Invoke runs the row insertion on the thread that owns GridControl1 and blocks
        ' until it finishes.
        Me.GridControl1.Invoke(Sub()
                                   Dim nrow As DataRow
                                   Dim pFilePath = pFileName.Directory.FullName

                                   nrow = Me.mdtSources.NewRow

                                   nrow(0) = pFilePath
                                   nrow(1) = pFileName.Name
                                   nrow(5) = lChannels


                                   ' Read only after GetAudioFileStats has completed.
                                   nrow(6) = SilentChecr.SilentChannels

                                   mdtSources.Rows.Add(nrow)
                               End Sub)

        ' True even when MediaInfo failed; only exceptions from the checker or Invoke escape.
        Return True
    End Function

    Public Delegate Sub AddNewRowEventHandler(ByVal pInfo As List(Of String))

End Class
