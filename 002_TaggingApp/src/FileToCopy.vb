Imports System.IO

''' <summary>
''' One file of a folder copy: copied on its own task so the manager's window stays responsive.
''' The destination folder is created when missing and an existing file is replaced.
''' </summary>
Public Class FileToCopy
    Public Property Source As String = ""
    Public Property Dest As String = ""

    Public Sub CopyFile()
        Dim lFolder As String = Path.GetDirectoryName(Dest)
        If lFolder <> "" AndAlso Not Directory.Exists(lFolder) Then Directory.CreateDirectory(lFolder)
        File.Copy(Source, Dest, True)
        ' Keeps the source's write time, as the robocopy path does with /copy:DT.
        File.SetLastWriteTime(Dest, File.GetLastWriteTime(Source))
    End Sub
End Class
