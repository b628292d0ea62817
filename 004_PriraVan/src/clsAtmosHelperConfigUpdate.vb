Imports System.IO

''' <summary>
''' Carries a settings file from the older per-user IsolatedStorage folder into gAppDataPath as
''' AtmosHelper9Settings.xml.
''' </summary>
Friend Class clsAtmosHelperConfigUpdate

    ''' <summary>
    ''' Returns True only when a file was copied. With fewer than two matching files, or on any
    ''' error, nothing is copied and it returns False without reporting anything.
    ''' </summary>
    Friend Function UpgradeIsolatedStorageConfig() As Boolean
        '======================================================
        'Check if the user has a copy of the settings in IsolatedStorage
        'If so
        '   Copy the settings from that to the new AppData folder
        '   Set variables so that the settings are re-loaded and the user doesn not have to reentere all their nice settings
        UpgradeIsolatedStorageConfig = False

        Dim di As New IO.DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "IsolatedStorage"))
        Try
            ' EnumerateFiles already throws for a missing folder, so the query is made inside the Try.
            Dim fi As IEnumerable(Of FileInfo) = From file As FileInfo In di.EnumerateFiles("PriraVan1.config", SearchOption.AllDirectories) Order By file.LastWriteTime Descending        'config files, most recent first

            Dim lPosition As Integer = 1
            For Each file In fi
                ' Only the entry at position 2 is copied, and any older ones are ignored. With a
                ' single match, nothing is copied.
                If lPosition = 2 Then 'take the 2nd config file from the list, as settings in the highest one may be at the default (blank) values.
                    ' Overwrite is True, so an existing settings file in the new folder is
                    ' replaced.
                    file.CopyTo(Path.Combine(gAppDataPath, "AtmosHelper9Settings.xml"), True)
                    UpgradeIsolatedStorageConfig = True
                End If
                lPosition = lPosition + 1
            Next
        Catch ex As Exception

        End Try
    End Function
End Class
