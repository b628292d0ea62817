' Loads performer and poster pictures named in the tag list into the first group of
' GalleryControl2. Each tag row is checked by name, its image address is downloaded, and a cloned
' copy is added as a gallery item labelled with its pixel size. Any failure for one row is
' swallowed, so the loop always continues.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports MMHDatabase
Imports VelsaVo

Partial Public Class frmMusicVideoScraper2
    Inherits XtraForm

    Public Delegate Sub ShowTagEditorEventHandler(pListBoxTMDBdata As clsListBoxTMDBdata)

    ''' <summary>
    ''' Returns True on every path, so callers cannot tell how many images actually loaded.
    ''' </summary>
    Private Async Function LoadImagesFromNFO() As Task(Of Boolean)

        Dim _i As clsListBoxTMDBdata
        Dim _url As String
        Dim _f As String

        Dim _images As String

        ' Names are matched case-insensitively through ToLower, and rows with other names are
        ' skipped.
        For Each _i In lbxTags.DataSource
            If _i.TagName.ToLower = "performer" Then
                Try
                    _url = _i.TagValue
                    _images = GetString(_i.TagValue2)
                    Dim _thumbs As String = GetString(_i.TagValue3)
                    ' Performer pictures are downloaded from TagValue3, while TagValue becomes the
                    ' caption and TagValue2 the description.
                    Using _img As Image = Await DownloadImageAsStream(_thumbs)
                        If _img IsNot Nothing Then
                            ' For example, a 300x450 download gives the hint "Web (300x450)".
                            _f = "Web (" & _img.Width & "x" & _img.Height & ")"
                            ' The image is cloned because Using disposes the downloaded original
                            ' when the block ends.
                            GalleryControl2.Gallery.Groups(0).Items.Add(New GalleryItem(_img.Clone, _url, _images) With {.Hint = _f, .Tag = _thumbs})
                        End If
                    End Using
                Catch ex As Exception
                End Try
            ElseIf _i.TagName.ToLower = "poster" Then
                Try
                    _images = GetString(_i.TagValue)
                    Using _img As Image = Await DownloadImageAsStream(_images)
                        If _img IsNot Nothing Then
                            _f = "Web (" & _img.Width & "x" & _img.Height & ")"
                            ' Poster items get the fixed caption "Poster" and carry the size text
                            ' as their description instead of a hint.
                            GalleryControl2.Gallery.Groups(0).Items.Add(New GalleryItem(_img.Clone, "Poster", _f) With {.Tag = _images})
                        End If
                    End Using
                Catch ex As Exception
                End Try
            End If
        Next

        Return True

    End Function
End Class
