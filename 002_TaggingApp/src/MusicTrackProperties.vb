' Describes one track by number, title, artist, file and media details. Strings default to empty,
' numbers to zero and DateInfo to Date's default value.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class MusicTrackProperties
    Public Property Track As Integer = 0
    Public Property Title As String = ""
    Public Property Artist As String = ""
    Public Property FileFKey As Integer = 0
    Public Property FileName As String = ""
    Public Property Video As String = ""
    Public Property Audio As String = ""
    Public Property Duration As Single = 0
    Public Property DateInfo As Date
End Class
