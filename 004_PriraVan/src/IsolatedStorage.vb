Imports System.IO
Imports System.Xml.Linq

' Settings store shared by PriraVan and TaggingApp (TaggingApp links this file): it lands in each
' program's root namespace as <Root>.IsolatedStorage.ConfigurationManager.
Namespace IsolatedStorage

    ''' <summary>
    ''' Named settings store kept as an XML file in gAppDataPath. Values are read and written as text;
    ''' changes are written to the file by Persist.
    ''' </summary>
    Public Class ConfigurationManager

        Private ReadOnly _FileName As String
        Private ReadOnly _Settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _Changed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ' Persist calls per settings file in this program, and how many of them this store has read: every store of a
        ' name reads the file anew once another has persisted to it, keeping its own changes not yet persisted.
        Private Shared ReadOnly _Persists As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private _PersistsRead As Integer

        ''' <summary>True when the store's settings file already existed when it was loaded.</summary>
        Public ReadOnly Property ConfigUpgraded As Boolean

        Private Sub New(fileName As String)
            _FileName = fileName
            _Persists.TryGetValue(fileName, _PersistsRead)
            _Persists(fileName) = _PersistsRead
            ConfigUpgraded = File.Exists(fileName)
            If ConfigUpgraded Then LoadFile(_Settings)
        End Sub

        Public Shared Function GetConfigurationManager(name As String) As ConfigurationManager
            Dim folder As String = gAppDataPath
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), name)
            Directory.CreateDirectory(folder)
            Return New ConfigurationManager(Path.Combine(folder, GetSettingsFileName(name)))
        End Function

        ''' <summary>The file names the programs' settings upgrades copy into (clsAtmosHelperConfigUpdate, clsMMH9ConfigUpdate).</summary>
        Private Shared Function GetSettingsFileName(name As String) As String
            Select Case name
                Case "PriraVan1"
                    Return "AtmosHelper9Settings.xml"
                Case "Music Media Helper", "TaggingApp"
                    Return "MMH9Settings.xml"
                Case Else
                    Return name & "Settings.xml"
            End Select
        End Function

        Private Sub LoadFile(target As Dictionary(Of String, String))
            Try
                For Each setting In XDocument.Load(_FileName).Root.Elements("Setting")
                    target(CStr(setting.Attribute("Key"))) = CStr(setting.Attribute("Value"))
                Next
            Catch ex As Exception
                ' An unreadable file leaves the defaults in place.
            End Try
        End Sub

        Public Function Read(key As String, Optional defaultValue As Object = "") As String
            Dim value As String = Nothing
            If _Persists(_FileName) <> _PersistsRead Then ReadPersisted()
            If _Settings.TryGetValue(key, value) Then Return value
            Return If(defaultValue Is Nothing, String.Empty, CStr(defaultValue))
        End Function

        Public Function ReadBoolean(key As String, Optional defaultValue As Object = False) As Boolean
            Dim value As String = Read(key, defaultValue).Trim
            Return value = "1" OrElse String.Equals(value, "True", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function ReadInteger(key As String, Optional defaultValue As Integer = 0) As Integer
            Dim value As Integer
            Return If(Integer.TryParse(Read(key, defaultValue), value), value, defaultValue)
        End Function

        Public Sub Write(key As String, value As Object)
            _Settings(key) = If(value Is Nothing, String.Empty, CStr(value))
            _Changed.Add(key)
        End Sub

        ''' <summary>Writes this store's changes to the file; settings written meanwhile by another instance of the same store are kept.</summary>
        Public Sub Persist()
            Dim merged = ReadPersisted()
            Dim doc As New XDocument(New XElement("Settings",
                From pair In merged Order By pair.Key Select New XElement("Setting", New XAttribute("Key", pair.Key), New XAttribute("Value", pair.Value))))
            doc.Save(_FileName)
            _Changed.Clear()
            _Persists(_FileName) += 1
            _PersistsRead = _Persists(_FileName)
        End Sub

        ''' <summary>Reads the file anew with this store's own changes over it; returns the merged settings.</summary>
        Private Function ReadPersisted() As Dictionary(Of String, String)
            Dim merged As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If File.Exists(_FileName) Then LoadFile(merged)
            For Each key In _Changed
                merged(key) = _Settings(key)
            Next
            For Each pair In merged
                _Settings(pair.Key) = pair.Value
            Next
            _PersistsRead = _Persists(_FileName)
            Return merged
        End Function

        ''' <summary>
        ''' Restores the form's position (and, unless locationOnly, its client size and maximized state)
        ''' saved by WriteFormSettings. The client size is kept, as the designer sets it, so the
        ''' anchored controls keep their places whatever the window frame adds.
        ''' </summary>
        Public Sub ReadFormSettings(form As System.Windows.Forms.Form, Optional locationOnly As Boolean = False)
            Dim prefix As String = form.Name & "."
            Dim bounds As New System.Drawing.Rectangle(ReadInteger(prefix & "Left", form.Left), ReadInteger(prefix & "Top", form.Top),
                                                        ReadInteger(prefix & "ClientWidth", form.ClientSize.Width), ReadInteger(prefix & "ClientHeight", form.ClientSize.Height))
            If Read(prefix & "Left", "") = "" OrElse Not System.Windows.Forms.Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(bounds)) Then Return
            form.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            form.Location = bounds.Location
            If locationOnly OrElse form.AutoSize Then Return ' an auto-sized form sizes itself
            form.ClientSize = bounds.Size
            If ReadBoolean(prefix & "Maximized", False) Then form.WindowState = System.Windows.Forms.FormWindowState.Maximized
        End Sub

        Public Sub WriteFormSettings(form As System.Windows.Forms.Form)
            Dim prefix As String = form.Name & "."
            If form.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                Write(prefix & "Left", form.Left)
                Write(prefix & "Top", form.Top)
                Write(prefix & "ClientWidth", form.ClientSize.Width)
                Write(prefix & "ClientHeight", form.ClientSize.Height)
            End If
            Write(prefix & "Maximized", form.WindowState = System.Windows.Forms.FormWindowState.Maximized)
            Persist()
        End Sub

    End Class

End Namespace
