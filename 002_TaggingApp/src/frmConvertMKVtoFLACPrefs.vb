' Lets the user edit the MKV-to-FLAC conversion preferences in a dialog and saves them to the
' application's configuration store. The constructor reads each stored setting and pushes it into
' its control. The change handlers then copy each edit into a private field. Save copies some
' fields into global settings, writes all of them to configuration and persists them. The caller
' reads the public properties after the dialog closes.
Imports TaggingApp.IsolatedStorage

Public Class frmConvertMKVtoFLACPrefs
    Private ConfigManager As ConfigurationManager
    ''' <summary>
    ''' These initializers are the fallbacks that remain if loading from configuration stops
    ''' partway.
    ''' </summary>
    Private mFLACLevel As Integer = 5
    Private mUse16BitForDDPlus As Object = False
    Private mJRiverXMLfiles As Boolean = False
    Private mTagMKVfiles As Boolean = False
    Private mUseFirstReleaseYear As Boolean = True
    Private mShowFirstGenreOnly As Boolean = True

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Any exception from here on skips the rest of the loading, leaving the later fields
            ' and controls at their initial values.
            ConfigManager = ConfigurationManager.GetConfigurationManager(Application.ProductName)
            mFLACLevel = ConfigManager.ReadInteger("MKVToFLACCompressionLevel", 5)

            If mFLACLevel = 5 Then
                cboFLACCompression.Text = "Level 5 (Default)"
            Else
                cboFLACCompression.Text = "Level " & CStr(mFLACLevel)
            End If

            ' The global is set when the dialog loads, not only when Save is clicked.
            gUse16BitForDDPlus = ConfigManager.ReadBoolean("Use16BitDDPlus", False)
            mUse16BitForDDPlus = gUse16BitForDDPlus
            ' Setting Checked raises the CheckedChanged handlers whenever the value changes, and
            ' they write the same value back to the matching field.
            chkUse16bitDDplus.Checked = gUse16BitForDDPlus

            mJRiverXMLfiles = ConfigManager.ReadBoolean("UseJRiverXMLfiles", False)
            chkJRiverXMLFiles.Checked = mJRiverXMLfiles

            mTagMKVfiles = ConfigManager.ReadBoolean("TagMKVfiles", False)
            chkTagMKVfiles.Checked = mTagMKVfiles

            mShowFirstGenreOnly = ConfigManager.ReadBoolean("ShowFirstGenreOnly", True)
            chkShowFirstGenreOnly.Checked = mShowFirstGenreOnly

            mUseFirstReleaseYear = ConfigManager.ReadBoolean("UseFirstReleaseYear", True)
            chkUseFirstReleaseYear.Checked = mUseFirstReleaseYear
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' The change handlers update the fields at once, so these properties return the edited values
    ''' even after Cancel.
    ''' </summary>
    Public ReadOnly Property FLACLevel As Integer
        Get
            Return mFLACLevel
        End Get
    End Property

    Public ReadOnly Property UseJRiverXMLfiles As Boolean
        Get
            Return mJRiverXMLfiles
        End Get
    End Property

    Public ReadOnly Property TagMKVfile As Boolean
        Get
            Return mTagMKVfiles
        End Get
    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' The globals are updated before the writes, so they keep the new values even if a
            ' write below fails.
            gShowOnlyFirstGenre = mShowFirstGenreOnly
            gUseFirstReleaseYear = mUseFirstReleaseYear
            gUse16BitForDDPlus = CBool(mUse16BitForDDPlus)
            ConfigManager.Write("MKVToFLACCompressionLevel", FLACLevel.ToString)
            ' CStr on a Boolean produces "True" or "False", the text that ReadBoolean reads back
            ' on the next load.
            ConfigManager.Write("Use16BitDDPlus", CStr(mUse16BitForDDPlus))
            ConfigManager.Write("UseJRiverXMLfiles", CStr(mJRiverXMLfiles))
            ConfigManager.Write("TagMKVfiles", CStr(mTagMKVfiles))
            ConfigManager.Write("ShowFirstGenreOnly", CStr(mShowFirstGenreOnly))
            ConfigManager.Write("UseFirstReleaseYear", CStr(mUseFirstReleaseYear))
            ' Persist comes after every Write, so the whole set is saved together.
            ConfigManager.Persist()
        Catch ex As Exception
            'do nothing
        End Try

        ' The dialog returns OK even when saving threw, because the exception is swallowed above.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub cboFLACCompression_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFLACCompression.SelectedIndexChanged
        ' The list position is taken as the level itself, so the items must be listed in level
        ' order from 0, with the sixth item meaning level 5.
        mFLACLevel = cboFLACCompression.SelectedIndex
    End Sub

    Private Sub chkJRiverXMLFiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkJRiverXMLFiles.CheckedChanged
        mJRiverXMLfiles = chkJRiverXMLFiles.Checked
    End Sub

    Private Sub frmConvertMKVtoFLACPrefs_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub chkShowFirstGenreOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowFirstGenreOnly.CheckedChanged
        mShowFirstGenreOnly = chkShowFirstGenreOnly.Checked
    End Sub

    Private Sub chkUseFirstReleaseYear_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseFirstReleaseYear.CheckedChanged
        If chkUseFirstReleaseYear.Checked Then
            mUseFirstReleaseYear = True
        Else
            mUseFirstReleaseYear = False
        End If
    End Sub

    Private Sub chkTagMKVfiles_CheckedChanged(sender As Object, e As EventArgs) Handles chkTagMKVfiles.CheckedChanged
        mTagMKVfiles = chkTagMKVfiles.Checked
    End Sub

    Private Sub chkUse16bitDDplus_CheckedChanged(sender As Object, e As EventArgs) Handles chkUse16bitDDplus.CheckedChanged
        ' This stores a boxed Boolean, which Save turns back into a Boolean with CBool.
        mUse16BitForDDPlus = chkUse16bitDDplus.Checked
    End Sub
End Class
