' Carries a DirectoryInfo with Folder, SoureFolder and HashCode strings, and Directory stays
' Nothing until assigned.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class clsFolderToProcess
    Public Property [Directory] As IO.DirectoryInfo
    Public Property Folder As String = ""
    Public Property SoureFolder As String = ""
    Public Property HashCode As String = ""
End Class
