' Holds one media file's details together with an AlbumFKey and a track number. Text starts empty,
' numbers at zero and DateInfo at Date's default.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class clsMediaFileInfo
    Public Property AlbumFKey As Integer = 0
    Public Property Artist As String = ""
    Public Property Album As String = ""
    Public Property BitRate As String = ""
    Public Property Track As Integer = 0
    Public Property FileFKey As Integer = 0
    Public Property Video As String = ""
    Public Property FileName As String = ""
    Public Property Title As String = ""
    Public Property Duration As Single = 0
    Public Property Audio As String = ""
    Public Property DateInfo As Date
End Class
