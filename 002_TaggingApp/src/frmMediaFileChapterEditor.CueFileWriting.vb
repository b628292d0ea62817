Imports System.IO
Imports DevExpress.XtraEditors

Partial Public Class frmMediaFileChapterEditor

    ' One cue sheet for the one saved Matroska file: the header names the file once, each chapter
    ' becomes a track that starts at its own INDEX time inside that file.
    Private Sub WriteHeaderToCUEFile(pCUEFileName As String, pFileName As String, pGenre As String, pYear As String, pArtist As String, pAlbum As String, pComment As String)
        Try
            If File.Exists(pCUEFileName) Then File.Delete(pCUEFileName)
            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                writer.WriteLine("REM GENRE " & AddQuotes(pGenre))
                If pYear.Trim <> "" Then writer.WriteLine("REM DATE " & pYear)
                writer.WriteLine("REM COMMENT " & AddQuotes(pComment))
                writer.WriteLine("PERFORMER " & AddQuotes(pArtist))
                writer.WriteLine("TITLE " & AddQuotes(pAlbum))
                writer.WriteLine("FILE " & AddQuotes(pFileName) & " WAVE")
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteHeaderToCUEFile: " & pCUEFileName & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub WriteTrackToCUEFile(pCUEFileName As String, pIndexTime As String, pTrackNo As String, pTitle As String, pArtist As String, pIndex As String)
        Try
            Using writer As StreamWriter = File.AppendText(pCUEFileName)
                writer.WriteLine("  TRACK " & pTrackNo.PadLeft(2, "0"c) & " AUDIO")
                writer.WriteLine("    TITLE " & AddQuotes(pTitle))
                writer.WriteLine("    PERFORMER " & AddQuotes(pArtist))
                writer.WriteLine("    INDEX 01 " & pIndexTime)
            End Using
        Catch ex As Exception
            XtraMessageBox.Show("Error in WriteTrackToCUEFile: " & pCUEFileName & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Function AddQuotes(pIn As String) As String
        Return """" & pIn & """"
    End Function

End Class
