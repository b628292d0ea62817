' Holds one movie's descriptive fields as settable properties, with every text value starting as
' an empty string and Runtime at zero.
Option Explicit On
Option Strict On
Option Infer Off

Imports VelsaVo.clsMediaDB

Public Class MovieProperties
    Public Property Title As String = ""
    Public Property Year As String = ""
    Public Property Genre As String = ""
    Public Property Cast As String = ""
    Public Property Directed As String = ""
    Public Property Plot As String = ""
    Public Property IMDB As String = ""
    Public Property NFOinfo As String = ""
    Public Property Runtime As Integer = 0
End Class
