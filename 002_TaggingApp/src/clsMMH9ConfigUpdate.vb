' Creates MMH9Settings.xml in gAppDataPath from an older settings file and reports whether a copy
' was made. An MMH8Settings.xml in that folder takes priority. Otherwise the IsolatedStorage
' folder under local application data is searched recursively for "Music Media Helper.config", and
' the matches are ordered newest first by last write time.
Imports System.IO

Class clsMMH9ConfigUpdate
    Friend Function UpgradeIsolatedStorageConfig() As Boolean

        'Old config file in MMH8.SettingsIsolatedStorage.obsolete folder is now in AppData\Local\MusicMediaHelper\Settings\MMH9Settings.xml
        If File.Exists(Path.Combine(gAppDataPath, "MMH8Settings.xml")) Then
            File.Copy(Path.Combine(gAppDataPath, "MMH8Settings.xml"), Path.Combine(gAppDataPath, "MMH9Settings.xml"), True)
            Return True
        End If


        Dim dir As DirectoryInfo = New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "IsolatedStorage"))
        If Not dir.Exists Then Return False
        Dim files As IEnumerable(Of FileInfo) = dir.EnumerateFiles("Music Media Helper.config", SearchOption.AllDirectories)
        Dim orderedFiles As IOrderedEnumerable(Of FileInfo) = files.OrderByDescending(Function(fi) fi.LastWriteTime)
        Dim cnt As Integer = 1
        Dim pReturn As Boolean = False
        ' The file search is lazy and only runs inside this loop, so errors during the search are
        ' caught here and the result reached so far is returned.
        Try
            For Each file As FileInfo In orderedFiles
                ' Because cnt starts at 1, only the second-newest match is copied; with newest,
                ' middle and oldest files the middle one is used. With a single match nothing is
                ' copied and the function returns False.
                If cnt = 2 Then
                    'copy to new config file name MMH9Settings.xml
                    file.CopyTo(Path.Combine(gAppDataPath, "MMH9Settings.xml"), True)
                    pReturn = True
                End If
                cnt = cnt + 1
            Next
        Catch ex As Exception

        End Try
        Return pReturn

    End Function


End Class
