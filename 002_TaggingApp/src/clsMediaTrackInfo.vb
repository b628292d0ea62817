' Carries a subset of clsMediaFileInfo's fields for one track: album key, names, file, audio and
' bit rate text, with DateInfo left at Date's default.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class clsMediaTrackInfo
    Public Property AlbumFKey As Integer = 0
    Public Property Artist As String = ""
    Public Property Album As String = ""
    Public Property Title As String = ""
    Public Property FileName As String = ""
    Public Property Audio As String = ""
    Public Property BitRate As String = ""
    Public Property DateInfo As Date
End Class
