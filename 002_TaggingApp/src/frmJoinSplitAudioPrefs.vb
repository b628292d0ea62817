' Preferences dialog for three silence-detection settings: a duration, a level in dB and an
' interval. On load it reads each value from a configuration store keyed by the product name, uses
' a fallback when the stored text is missing or fails to convert, and shows the values in spin
' editors. Editor changes are copied straight into the backing fields, which the read-only
' properties return to the caller. Save writes the editor text back and persists it before closing
' with OK, while Cancel only closes.
Imports System.ComponentModel

Public Class frmJoinSplitAudioPrefs
    Dim ConfigManager As IsolatedStorage.ConfigurationManager

    ''' <summary>
    ''' These initial values are what the properties return until Load runs, after which they are
    ''' overwritten by stored or fallback values.
    ''' </summary>
    Private _SilenceDuration As Single = 1.5
    Private _SilenceLeveldB As Integer = -40
    Private _TimeBetweenSilence As Single = 3

    Public Sub New()
        InitializeComponent()
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub frmJoinSplitAudioPrefs_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ' A stored value that CSng cannot convert, such as "abc", lands in the Catch and
            ' becomes 1.2.
            _SilenceDuration = CSng(ConfigManager.Read("sSilenceDuration", CStr(1.2)))
        Catch ex As Exception
            _SilenceDuration = 1.2
        End Try
        spinDuration.Text = _SilenceDuration

        Try
            _SilenceLeveldB = CInt(ConfigManager.Read("sSilenceLeveldB", "-42"))
        Catch ex As Exception
            _SilenceLeveldB = -42
        End Try
        SpinNoiseElevel.Text = CStr(_SilenceLeveldB)

        Try
            _TimeBetweenSilence = CSng(ConfigManager.Read("sSilenceInterval", "6"))
        Catch ex As Exception
            _TimeBetweenSilence = 6
        End Try
        SpinInterval.Text = CStr(_TimeBetweenSilence)

    End Sub

    Public ReadOnly Property SilenceDuration() As Single
        Get
            Return _SilenceDuration
        End Get
    End Property

    Public ReadOnly Property SilenceLevel() As Integer
        Get
            Return _SilenceLeveldB
        End Get
    End Property

    Public ReadOnly Property SilenceInterval() As Single
        Get
            Return _TimeBetweenSilence
        End Get
    End Property

    ''' <summary>
    ''' The values are written as the raw editor text, so the next Load parses them again with CSng
    ''' or CInt.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            ConfigManager.Write("sSilenceDuration", spinDuration.Text)
            ConfigManager.Write("sSilenceLeveldB", SpinNoiseElevel.Text)
            ConfigManager.Write("sSilenceInterval", SpinInterval.Text)

            'Write values to the config store
            ConfigManager.Persist()
        Catch ex As Exception

        End Try

        ' The dialog returns OK even when a write or Persist throws, because the Catch is empty.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Because the fields follow every edit, the properties return edited values even after Cancel.
    ''' </summary>
    Private Sub spinDuration_EditValueChanged(sender As Object, e As EventArgs) Handles spinDuration.EditValueChanged
        _SilenceDuration = CSng(spinDuration.Text)
    End Sub

    Private Sub SpinNoiseElevel_EditValueChanged(sender As Object, e As EventArgs) Handles SpinNoiseElevel.EditValueChanged
        _SilenceLeveldB = CInt(SpinNoiseElevel.Text)
    End Sub

    Private Sub SpinInterval_EditValueChanged(sender As Object, e As EventArgs) Handles SpinInterval.EditValueChanged
        _TimeBetweenSilence = CSng(SpinInterval.Text)
    End Sub

End Class
