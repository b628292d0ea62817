Imports System.Data.Common
Imports System.Drawing.Configuration
Imports System.IO
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports DevExpress.XtraEditors
Imports Downloader
Imports KnownFolderPaths

Public Class MMHUpdater
    ''' <summary>
    ''' Raised with status text for the caller to show: the version line, download progress and
    ''' completion messages.
    ''' </summary>
    Public Event UpdateLabel(pText As String)
    ''' <summary>
    ''' Raised with the file to install, either the full path from the download-complete handler or
    ''' the bare installer name from CheckIfUpdateAvailable.
    ''' </summary>
    Public Event InstallUpdateNow(FileToDownload As String)
    ''' <summary>
    ''' Declared WithEvents so that assigning a new instance in DownLoadFileInBackground hooks the
    ''' two download handlers below to it.
    ''' </summary>
    Private WithEvents _FileDownloader As clsDownloadFile
    Private _UIVersionNumber As String
    Private _CheckIfUpdateAvailableIsRunning As Boolean
    Private _ManualCheckForUpdate As Boolean = False
    Private _InstallUpdateNow As Boolean = False
    Private _FileToInstall As String = String.Empty
    ''' <summary>
    ''' Shared hand-off between GetLatestVersionFromWeb and CheckIfUpdateAvailable. The fetch runs
    ''' as a Task(Sub) whose return value is discarded, so the caller reads its result from this
    ''' field.
    ''' </summary>
    Private _LatestVersionFromWeb As String = String.Empty
    Private _ApplicationRestarting As Boolean
    Private _ForceMSIDownload As Boolean = False
    Private _URLtoDownload As String
    Private _URLforChangeLog As String
    Private _ThisProgramIsOfficialRelease As Boolean
    Private _ThisProgramIsBetaRelease As Boolean
    Private Shared ReadOnly separator As Char() = {" "c}
    ''' <summary>
    ''' Builds a version sentence from the current program version plus any trailing beta text. For
    ''' example, "7.4.2 Beta 3" with gVersionNumber "7.5.0" becomes "7.5.0 Beta 3" before parsing.
    ''' Replace swaps every occurrence of the first word, not only the first one.
    ''' </summary>
    Private Function GetBetaCorrectedNumericVersionNumber(sentence As String) As Single
        Dim firstWord As String()
        Dim editedSentence As String
        firstWord = sentence.Split(" ", StringSplitOptions.RemoveEmptyEntries)
        editedSentence = sentence.Replace(firstWord(0), gVersionNumber.Trim)
        Return GetNumericVersionNo(editedSentence, editedSentence)
    End Function
    ''' <summary>
    ''' Returns a sortable Single of the form Year.MMDD, with two beta digits appended when beta
    ''' opt-in is on. It also returns the bare version text through pVersion. The text needs at
    ''' least three dot-separated parts, or the index into VersionList fails.
    ''' </summary>
    Private Function GetNumericVersionNo(pVersionString As String, ByRef pVersion As String) As Single
        ' this function returns is an integer for the version number so version 6.0.6.0 would be converted to 60600
        Dim lNumVersion As Single
        Dim lVersion As String
        ' The "Version " prefix and the "*" marker are removed first, so web lines such as
        ' "Version 7.4.2*" parse like plain version numbers.
        Dim lVNumeric As String = pVersionString.Replace("Version ", "").Replace("*", "")
        If lVNumeric.Contains(" ") Then
            lVersion = lVNumeric.Substring(0, lVNumeric.IndexOf(" ")).Trim
        Else
            lVersion = lVNumeric
        End If
        pVersion = lVersion
        Dim VersionList As String() = lVersion.Split(".", StringSplitOptions.None)
        Dim Year As Integer = GetInt(VersionList(0))
        Dim Month As Integer = GetInt(VersionList(1))
        Dim Day As Integer = GetInt(VersionList(2))
        ' Worked example: "7.4.2" gives Year 7 and the string "7.0402", so 7.4.10 ("7.0410") ranks
        ' above 7.4.9 ("7.0409").
        lNumVersion = GetSingle(Year & "." & VersionList(1).PadLeft(2, "0"c) & VersionList(2).PadLeft(2, "0"c))
        ' The check needs the lowercase word "beta" followed by a space. Without opt-in, beta text
        ' after the first space is ignored and only the base number counts.
        If gBetaReleaseOptIn AndAlso lVNumeric.ToLower.Contains("beta ") Then 'we should add the beta numbers to the version no
            pVersionString = lVNumeric.Replace(" Beta ", " ", StringComparison.OrdinalIgnoreCase) ' culture-aware Replace is not implemented in Mono 6.8
            If pVersionString.Contains(" ") Then
                Dim parts As String() = pVersionString.Split(" ", StringSplitOptions.None)
                ' Stepping back one day, or one month when the day is 0, ranks a beta below its
                ' own release. For example, "7.4.2 Beta 3" gives "7.040103", which sits between
                ' 7.4.1 (7.0401) and 7.4.2 (7.0402). For "7.4.0 Beta 3" the month drops instead,
                ' giving "7.030003".
                If Day = 0 Then
                    ' decrement the month number as we need to do this before add betanumber on
                    Month -= 1
                Else
                    ' decrement the day number as beta number to be added
                    Day -= 1
                End If
                Dim betaNumber As String = GetLeadingDigits(parts(1))
                lNumVersion = GetSingle(Year & "." & Month.ToString.PadLeft(2, "0"c) & Day.ToString.PadLeft(2, "0"c) & betaNumber.PadLeft(2, "0"c))
                ' The returned text becomes, for example, "7.4.2beta3", and the caller uses it to
                ' build the update file name.
                pVersion = pVersion & "beta" & betaNumber
            Else
                ' Used when no space is left after removing " Beta ", for example when the beta
                ' text directly follows the version. The rest of the string is then appended as
                ' the beta digits.
                lNumVersion = GetSingle(Year & "." & Month.ToString.PadLeft(2, "0"c) & Day.ToString.PadLeft(2, "0"c) & pVersionString.Trim.PadLeft(2, "0"c))
            End If
        End If
        Return lNumVersion
    End Function
    ''' <summary>
    ''' Streams the page at url line by line and stops at the first trimmed line that starts with
    ''' "Version ". Any text from "(" onward is cut off, so "Version 7.4.2 (notes)" yields "Version
    ''' 7.4.2". The result is stored in _LatestVersionFromWeb as well as returned.
    ''' </summary>
    Private Function GetLatestVersionFromWeb(url As String) As String
        Dim LatestVersionFromWeb As String = String.Empty
        Dim counter As Integer = 0
        Try
            Using client As New HttpClient
                ' .Result blocks the current thread. The callers run this method on its own
                ' LongRunning task, so the UI thread is not held.
                Using stream As Stream = client.GetStreamAsync(url).Result
                    Using reader As New StreamReader(stream)
                        While reader.Peek() >= 0
                            Dim line As String = reader.ReadLine.Trim
                            If line.StartsWith("Version ") Then
                                LatestVersionFromWeb = line.Trim
                                If LatestVersionFromWeb.Contains("(") Then
                                    LatestVersionFromWeb = LatestVersionFromWeb.Substring(0, LatestVersionFromWeb.IndexOf("(")).Trim
                                End If
                                _LatestVersionFromWeb = LatestVersionFromWeb
                                Return LatestVersionFromWeb
                            End If
                            counter += 1
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' A network or read failure, like a page without a Version line, ends with an empty
            ' result. CheckIfUpdateAvailable treats that as "could not check for updates".
            LatestVersionFromWeb = String.Empty
        End Try
        _LatestVersionFromWeb = LatestVersionFromWeb
        Return LatestVersionFromWeb
    End Function
    ''' <summary>
    ''' Fires after the downloader finishes. It hands on _FileToInstall, which
    ''' DownLoadFileInBackground set before starting the download.
    ''' </summary>
    Private Sub _FileDownloader_DownloadFileCompleted() Handles _FileDownloader.DownloadFileCompleted
        RaiseEvent UpdateLabel("Update Download Complete")
        RaiseEvent InstallUpdateNow(_FileToInstall)
    End Sub
    Private Sub _FileDownloader_DownloadProgressChanged(pProgressText As String) Handles _FileDownloader.DownloadProgressChanged
        RaiseEvent UpdateLabel(pProgressText)
    End Sub
    ''' <summary>
    ''' Compares the running version with the version on the official page, and also with the beta
    ''' page when beta opt-in is set. It then updates the label. On a manual check it also shows a
    ''' dialog and can download the installer. It returns True when the check finishes, including
    ''' when the web is unreachable, and False when an exception is caught.
    ''' </summary>
    Public Async Function CheckIfUpdateAvailable(pManualCheckForUpdate As Boolean) As Task(Of Boolean)
        _CheckIfUpdateAvailableIsRunning = True
        _ManualCheckForUpdate = pManualCheckForUpdate
        Dim VersionNo As String = ""
        Dim TaskToAwait As Task
        Dim DisplayedVersionNo As Single
        Dim DisplayedVersion As String
        ' An empty gBetaVersionNumber marks an official build. Otherwise the beta string is both
        ' displayed and compared.
        If gBetaVersionNumber = "" Then
            _ThisProgramIsOfficialRelease = True
            _ThisProgramIsBetaRelease = False
            _UIVersionNumber = "Version: " & gVersionNumber & " Checking for updates..."
            RaiseEvent UpdateLabel(_UIVersionNumber)
            DisplayedVersion = gVersionNumber.Trim
            DisplayedVersionNo = GetNumericVersionNo(gVersionNumber, VersionNo)
        Else
            _ThisProgramIsOfficialRelease = False
            _ThisProgramIsBetaRelease = True
            _UIVersionNumber = "Version: " & gBetaVersionNumber & " Checking for updates..."
            RaiseEvent UpdateLabel(_UIVersionNumber)
            DisplayedVersion = gBetaVersionNumber
            DisplayedVersionNo = GetNumericVersionNo(gBetaVersionNumber, VersionNo)
        End If
        ' Opt-in is switched on automatically for any build whose version text contains "Beta".
        ' This check is case-sensitive.
        If gVersionNumber.Contains("Beta") Or gBetaVersionNumber.Contains("Beta") Then
            gBetaReleaseOptIn = True
        End If
        Try
            ' The field is cleared first so that stale text from an earlier run cannot pass for a
            ' fresh result if the fetch returns nothing.
            _LatestVersionFromWeb = String.Empty
            ' I need to check for beta version if we have opted into the beta version
            TaskToAwait = New Task(Sub() GetLatestVersionFromWeb(gURLtoVersionFiles), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
            TaskToAwait.Start()
            Await TaskToAwait
            ' The short delay follows each fetch before the shared field is read.
            Await Task.Delay(100)
            Dim lVersionNumber As String = _LatestVersionFromWeb
            lVersionNumber = lVersionNumber.Replace("Version", String.Empty).Trim
            lVersionNumber = lVersionNumber.Replace("(", String.Empty).Replace(")", String.Empty)
            ' Returns True here, so "could not reach the server" counts as a completed check for
            ' the caller.
            If lVersionNumber = String.Empty Then
                _CheckIfUpdateAvailableIsRunning = False
                _UIVersionNumber = "Version: " & gVersionNumber & " (could not check for updates)"
                If gBetaVersionNumber <> String.Empty Then
                    _UIVersionNumber = "Version: " & gBetaVersionNumber & " (could not check for updates)"
                End If
                RaiseEvent UpdateLabel(_UIVersionNumber)
                Return True
            End If
            'The next lines of code make sure the msi is downloaded to be installed
            If _LatestVersionFromWeb.Contains("*"c) Then
                _ForceMSIDownload = True
            End If
            _ForceMSIDownload = True
            ' VersionNo is overwritten with the bare web version, which feeds the file name below.
            Dim LatestVersionNumber As Single = GetNumericVersionNo(_LatestVersionFromWeb, VersionNo)
            Dim FileName As String = "MMHUpdate-" & VersionNo & ".zip"
            Dim UpdateAvailable As Boolean = False
            ' The comparison is strictly greater-than, so an equal version is not offered as an
            ' update.
            If LatestVersionNumber > DisplayedVersionNo Then
                UpdateAvailable = True
                _LatestVersionFromWeb = lVersionNumber
                _URLtoDownload = gURLtoInstaller
                _URLforChangeLog = gURLtoVersionFiles
            End If
            Dim LatestBetaVersionNumber As String = ""
            Dim LatestBetaVersionSingle As Single = 0
            Dim FileNameBeta As String = ""
            If gBetaReleaseOptIn Then
                ' The beta fetch overwrites _LatestVersionFromWeb, so the official result is saved
                ' here and restored when the beta is not newer.
                Dim OfficialVersionFromWeb As String = _LatestVersionFromWeb
                TaskToAwait = New Task(Sub() GetLatestVersionFromWeb(gURLtoBetaVersionFiles), TaskCreationOptions.LongRunning Or TaskCreationOptions.PreferFairness)
                TaskToAwait.Start()
                Await TaskToAwait
                Await Task.Delay(100)
                LatestBetaVersionNumber = _LatestVersionFromWeb
                LatestBetaVersionNumber = LatestBetaVersionNumber.Replace("Version", String.Empty).Trim
                ' If the beta page gives nothing, LatestBetaVersionSingle stays 0 and can never
                ' beat the displayed version.
                If LatestBetaVersionNumber <> String.Empty Then LatestBetaVersionSingle = GetNumericVersionNo(LatestBetaVersionNumber, VersionNo)
                FileNameBeta = "MMHUpdate-" & VersionNo & ".zip"
                ' The beta is compared with the running version, not with the official web
                ' version. When both are newer, the beta's URLs and version text win.
                If LatestBetaVersionSingle > DisplayedVersionNo Then
                    UpdateAvailable = True
                    _LatestVersionFromWeb = LatestBetaVersionNumber
                    _URLtoDownload = gURLtoBetaInstaller
                    If LatestBetaVersionNumber.Contains("*"c) Then
                        _ForceMSIDownload = True
                    End If
                    _URLforChangeLog = gURLtoBetaVersionFiles
                Else
                    _LatestVersionFromWeb = OfficialVersionFromWeb
                End If
            End If
            ' Strips the prefix so the label and dialog show only the number, for example "7.4.2".
            _LatestVersionFromWeb = _LatestVersionFromWeb.Replace("Version ", "")
            If _ManualCheckForUpdate Then
                If UpdateAvailable Then
                    ' set availability message ready in case user already has Form open
                    _UIVersionNumber = "Version: " & DisplayedVersion & " (Update Available: " & _LatestVersionFromWeb & ")"
                    RaiseEvent UpdateLabel(_UIVersionNumber)
                    ' Lets the label repaint before the modal dialog blocks input.
                    Application.DoEvents()
                    ' prompt for update
                    If XtraDialog.Show(New UpdateAvailableDialog(True, "An update Is available. Would you Like To update the application now?", "Current Version: " & DisplayedVersion & "  New Version: " & _LatestVersionFromWeb, _URLforChangeLog),
                                    "Update Available", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        If _ForceMSIDownload Then
                            ' Downloads the installer into Downloads or the temp folder. Progress
                            ' and completion come back through the _FileDownloader handlers.
                            Dim FileToDownload As String = Await DownLoadFileInBackground("MMHInstaller.msi", _URLtoDownload)
                            TaskToAwait = Task.Delay(500)
                            Await TaskToAwait
                            If _InstallUpdateNow Then
                                _CheckIfUpdateAvailableIsRunning = False
                                RaiseEvent InstallUpdateNow("MMHInstaller.msi")
                                Return True
                            End If
                        End If
                        Application.DoEvents()
                    Else
                        ' user doesn't want to update now
                    End If
                Else
                    ' no update available
                    _UIVersionNumber = "Version: " & DisplayedVersion
                    RaiseEvent UpdateLabel(_UIVersionNumber)
                    ' When the check is manual, only the field changes here and no UpdateLabel
                    ' event is raised for this beta text.
                    If gBetaVersionNumber <> String.Empty Then
                        _UIVersionNumber = "Version: " & gBetaVersionNumber
                    End If
                    XtraMessageBox.Show("You are using the current version", "No Update Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else ' not manual check for update
                If UpdateAvailable Then
                    _UIVersionNumber = "Version: " & DisplayedVersion & " (Update Available: " & _LatestVersionFromWeb & ")"
                    RaiseEvent UpdateLabel(_UIVersionNumber)
                Else
                    _UIVersionNumber = "Version: " & DisplayedVersion
                    If gBetaVersionNumber <> String.Empty Then
                        _UIVersionNumber = "Version: " & gBetaVersionNumber
                    End If
                    RaiseEvent UpdateLabel(_UIVersionNumber)
                End If
            End If
            _CheckIfUpdateAvailableIsRunning = False
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sends a HEAD request for url/pFileName. Any 2xx status counts as the file existing.
    ''' Exceptions from SendAsync are not caught here.
    ''' </summary>
    Private Async Function CheckFileExistsAsync(pFileName As String, url As String) As Task(Of Boolean)
        Using client As New HttpClient()
            Dim response = Await client.SendAsync(New HttpRequestMessage(HttpMethod.Head, url & "/" & pFileName))
            Return response.IsSuccessStatusCode
        End Using
    End Function
    ''' <summary>
    ''' Picks the user's Downloads folder, falling back to the system temp folder when that folder
    ''' cannot be found. It then downloads to that folder and returns the full path, or an empty
    ''' string after showing the error.
    ''' </summary>
    Private Async Function DownLoadFileInBackground(pFileName As String, pURLtoInstaller As String) As Task(Of String)
        Dim FileName As String = String.Empty
        Dim MMHUpdatepath As String = ""
        Dim IsFolder As Boolean = False
        Try
            Try
                MMHUpdatepath = KnownFolders.GetPath(KnownFolder.Downloads)
                IsFolder = Directory.Exists(MMHUpdatepath)
            Catch Exception As Exception
            End Try
            ' Both conditions are checked, so an empty path and a path that does not exist on disk
            ' each cause the fallback.
            If GetString(MMHUpdatepath) = "" Or IsFolder = False Then
                MMHUpdatepath = Path.GetTempPath()
            End If
            ' temp path is c:\users\username\AppData\Local\Temp
            FileName = Path.Combine(MMHUpdatepath, pFileName)
            ' An older copy is deleted first so the downloader writes a fresh file.
            If File.Exists(FileName) Then
                File.Delete(FileName)
            End If
            ' Set before the download starts, because the completion handler reads this field to
            ' raise InstallUpdateNow.
            _FileToInstall = FileName
            Dim TaskToAwait As Task
            ' A new instance on each call replaces the old one, so only the latest download's
            ' events are handled.
            _FileDownloader = New clsDownloadFile
            Await _FileDownloader.DownloadFile(pURLtoInstaller, FileName)
            Application.DoEvents()
            TaskToAwait = Task.Delay(100)
            Await TaskToAwait
            Return FileName
        Catch ex As Exception
            XtraMessageBox.Show("Error in DownLoadFileInBackground (file: " & FileName & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Cleared so that a later completion event cannot point at a failed file.
            _FileToInstall = String.Empty
            Return String.Empty
        End Try

    End Function

End Class
