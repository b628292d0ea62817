' Pairs an integer ID with Folder, SoureFolder and HashCode strings, each starting empty.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class clsFolderInDatabase
    Public Property ID As Integer
    Public Property Folder As String = ""
    Public Property SoureFolder As String = ""
    Public Property HashCode As String = ""
End Class
