' Shows seven Copy Penteo tagging and remix options as check boxes, loads them from the product's
' configuration store when the form opens, and writes them back only when Save is clicked. The
' change handlers link the options: the two rename choices always end up with exactly one checked,
' and the two quad silent remix choices allow at most one. Save stores each option, then the form
' settings, persists everything and closes. Cancel closes without writing and sets the flag
' callers read through FormWasCancelled.
Imports DevExpress.XtraEditors

Public Class frmCopyPenteoTagsPreferences
    ''' <summary>
    ''' Fetched once in the constructor for this product name and shared by the load and save
    ''' handlers.
    ''' </summary>
    Private ConfigManager As TaggingApp.IsolatedStorage.ConfigurationManager
    ''' <summary>
    ''' Only the Cancel button sets this, so closing through Save or any other path leaves it False.
    ''' </summary>
    Private mFormCancelled As Boolean = False
    Public ReadOnly Property FormWasCancelled As Boolean
        Get
            Return mFormCancelled
        End Get
    End Property

    Protected Overrides ReadOnly Property ShowMode() As FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ConfigManager = TaggingApp.IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Form settings are restored before the option values, and WriteFormSettings stores them
        ' again on Save.
        ConfigManager.ReadFormSettings(Me, False)
        ' Load values from config file

        chkReTagAlbumArtist.Checked = ConfigManager.ReadBoolean("CopyPenteoAlbumArtist", True)
        chkTagWithCoverArt.Checked = ConfigManager.ReadBoolean("CopyPenteoTagCoverArt", True)
        ' The rename handlers fire as each box is set, so the later title-only value wins. If both
        ' are stored True, the artist box clears the title box, then setting the title box True
        ' clears the artist box, leaving title-only checked.
        chkRenameFilesWithArtistName.Checked = ConfigManager.ReadBoolean("CopyPenteoRenameArtistTitle", False)
        chkRenameWithTitle.Checked = ConfigManager.ReadBoolean("CopyPenteoRenameTileOnly", True)
        chkRemixQuadSilentC.Checked = ConfigManager.ReadBoolean("CopyPenteoRemixQSC", True)
        chkRemixQuadSilentCandLFE.Checked = ConfigManager.ReadBoolean("CopyPenteoRemixQSCLFE", False)
        chkRemix4pt1in6ch.Checked = ConfigManager.ReadBoolean("CopyPenteoRemix4pt1in6ch", False)
        Application.DoEvents()
    End Sub
    Private Sub chkReTagAlbumArtist_CheckedChanged(sender As Object, e As EventArgs) Handles chkReTagAlbumArtist.CheckedChanged
    End Sub
    Private Sub chkRenameFilesWithArtistName_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenameFilesWithArtistName.CheckedChanged
        ' Setting the other box fires its handler, which sets this box to the value it already
        ' has, so no further event fires and the pair settles with one checked.
        If chkRenameFilesWithArtistName.Checked Then
            chkRenameWithTitle.Checked = False
        Else
            chkRenameWithTitle.Checked = True
        End If
    End Sub

    Private Sub chkRenameWithTitle_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenameWithTitle.CheckedChanged
        If chkRenameWithTitle.Checked Then
            chkRenameFilesWithArtistName.Checked = False
        Else
            chkRenameFilesWithArtistName.Checked = True
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' No option is written here, so the stored values stay as they were when the form loaded.
        mFormCancelled = True
        Me.Close()

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Each option is stored as the text of its Boolean, which ReadBoolean reads back on the
        ' next load.
        ConfigManager.Write("CopyPenteoAlbumArtist", CStr(chkReTagAlbumArtist.Checked))
        ConfigManager.Write("CopyPenteoTagCoverArt", CStr(chkTagWithCoverArt.Checked))
        ConfigManager.Write("CopyPenteoRenameArtistTitle", CStr(chkRenameFilesWithArtistName.Checked))
        ConfigManager.Write("CopyPenteoRenameTileOnly", CStr(chkRenameWithTitle.Checked))
        ConfigManager.Write("CopyPenteoRemixQSC", CStr(chkRemixQuadSilentC.Checked))
        ConfigManager.Write("CopyPenteoRemixQSCLFE", CStr(chkRemixQuadSilentCandLFE.Checked))
        ConfigManager.Write("CopyPenteoRemix4pt1in6ch", CStr(chkRemix4pt1in6ch.Checked))

        ConfigManager.WriteFormSettings(Me)
        ' Persist runs after every Write, so all seven options and the form settings are saved
        ' together.
        ConfigManager.Persist()
        Me.Close()
    End Sub

    Private Sub chkTagWithCoverArt_CheckedChanged(sender As Object, e As EventArgs) Handles chkTagWithCoverArt.CheckedChanged
    End Sub

    Private Sub chkRemixQuadSilentC_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemixQuadSilentC.CheckedChanged
        ' Only checking clears the other remix, so both may be unchecked. The 4.1 in 6 channel
        ' option is not linked to either.
        If chkRemixQuadSilentC.Checked Then
            chkRemixQuadSilentCandLFE.Checked = False
        End If
    End Sub

    Private Sub chkRemixQuadSilentCandLFE_CheckedChanged_1(sender As Object, e As EventArgs) Handles chkRemixQuadSilentCandLFE.CheckedChanged
        ' Checking the centre-and-LFE remix clears the silent centre remix.
        If chkRemixQuadSilentCandLFE.Checked Then
            chkRemixQuadSilentC.Checked = False
        End If
    End Sub
End Class
