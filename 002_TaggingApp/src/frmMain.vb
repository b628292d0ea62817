Imports System.IO

''' <summary>
''' The program's tool locations, as the join code asks for them (frmMain.TheAppPaths.FFCmd).
''' Every tool sits beside the program.
''' </summary>
Public NotInheritable Class frmMain
    Public Shared ReadOnly Property TheAppPaths As New AppPaths

    Public Class AppPaths
        Public ReadOnly Property FFCmd As String
            Get
                Return Path.Combine(AppContext.BaseDirectory, "ffmpeg.exe")
            End Get
        End Property
    End Class
End Class
