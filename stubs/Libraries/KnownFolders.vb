' Stand-in for the KnownFolderPaths library (not served by any registry here): the user's folders on this
' machine, read from the XDG user-dirs file (~/.config/user-dirs.dirs), else ~/Downloads.
Imports System.Text.RegularExpressions

Namespace KnownFolderPaths

    Public Enum KnownFolder
        Downloads
    End Enum

    Public NotInheritable Class KnownFolders
        Private Shared ReadOnly _XdgNames As New Dictionary(Of KnownFolder, String) From {
            {KnownFolder.Downloads, "XDG_DOWNLOAD_DIR"}}
        Private Shared ReadOnly _Fallbacks As New Dictionary(Of KnownFolder, String) From {
            {KnownFolder.Downloads, "Downloads"}}

        Private Sub New()
        End Sub

        Public Shared Function GetPath(folder As KnownFolder) As String
            Dim lHome As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Dim lConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
            If String.IsNullOrEmpty(lConfigHome) Then lConfigHome = Path.Combine(lHome, ".config")
            Dim lDirsFile As String = Path.Combine(lConfigHome, "user-dirs.dirs")
            If File.Exists(lDirsFile) Then
                ' lines look like: XDG_DOWNLOAD_DIR="$HOME/Downloads"
                For Each lLine In File.ReadAllLines(lDirsFile)
                    Dim lMatch = Regex.Match(lLine, "^\s*" & _XdgNames(folder) & "\s*=\s*""(.*)""\s*$")
                    If lMatch.Success Then
                        Return lMatch.Groups(1).Value.Replace("$HOME", lHome)
                    End If
                Next
            End If
            Return Path.Combine(lHome, _Fallbacks(folder))
        End Function
    End Class

End Namespace
