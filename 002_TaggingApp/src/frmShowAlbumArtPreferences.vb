' Lets the user edit three album-art preferences: cover art file names, disc art file names and
' local search folders. Each is stored through ConfigManager as one pipe-delimited string and
' shown in its own memo editor as one entry per line. On load, GetPreferenceSettings reads the
' strings and splits them into lines. On save, the lines are trimmed, checked by
' CheckFileNameIsValid and joined back with pipes before being written and persisted. Cancel only
' sets a flag that the caller reads through FormWasCancelled.
Imports System.Data.Common
Imports DevExpress.XtraEditors


Public Class frmShowAlbumArtPreferences


    Private ConfigManager As IsolatedStorage.ConfigurationManager
    Private mdtSources As DataTable
    Private _CoverArtFileNames As String
    Private _DiscArtFileNames As String
    Private _LocalAlbumRootFolders As String

    Private mLastFolderSelected As String = ""
    Private mFormCancelled As Boolean = False
    ''' <summary>
    ''' True only after the Cancel button is pressed; Save or closing the window any other way
    ''' leaves it False.
    ''' </summary>
    ReadOnly Property FormWasCancelled As Boolean
        Get
            Return mFormCancelled

        End Get
    End Property

    ''' <summary>
    ''' The configuration manager is keyed by Application.ProductName, so every form using that name
    ''' shares the same stored settings.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.  
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ConfigManager = IsolatedStorage.ConfigurationManager.GetConfigurationManager(Application.ProductName)
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ConfigManager.ReadFormSettings(Me, False)
        mdtSources = New DataTable()
        GetPreferenceSettings(False)


    End Sub

    Private Sub GetPreferenceSettings(Optional pIgnoreLasteFolderSelected As Object = False)

        ' These keys must match the ones btnSave_Click writes, including the
        ' "AlbumArtSearcFolders" spelling, or saved values will not be read back.
        _CoverArtFileNames = ConfigManager.Read("AlbumArtCoverFiles", "folder.jpg|cover.jpg")
        _DiscArtFileNames = ConfigManager.Read("AlbumArtDiscartFiles", "discart.png|cdart.png")
        _LocalAlbumRootFolders = ConfigManager.Read("AlbumArtSearcFolders", "")

        MemoEditCoverArtNames.Text = ""
        MemoEditDiscArtNames.Text = ""
        MemoEditSearchFolders.Text = ""
        MemoEditCoverArtNames.Text = ConvertDelimtedPreferenceStringToText(_CoverArtFileNames)
        MemoEditDiscArtNames.Text = ConvertDelimtedPreferenceStringToText(_DiscArtFileNames)
        MemoEditSearchFolders.Text = ConvertDelimtedPreferenceStringToText(_LocalAlbumRootFolders)

    End Sub

    Private Function ConvertDelimtedPreferenceStringToText(pInput As String) As String
        Dim lRetVal = ""
        If pInput.Length > 0 Then
            ' Blank or whitespace-only items are dropped, so "folder.jpg| |cover.jpg" becomes two
            ' lines.
            For Each lItem In pInput.Split("|")
                If Not lItem.Trim() = "" Then
                    lRetVal &= lItem.Trim() & vbNewLine
                End If
            Next
        End If

        Return lRetVal.TrimEnd(vbCr)
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim lRetVal = ""
        Dim lDiscRetVal = ""
        Dim lRootRetVal = ""
        For Each lItem In Me.MemoEditCoverArtNames.Lines
            Dim lValidatedFileName = lItem.Trim()
            If lValidatedFileName = "" Then Continue For

            ' Errors are signalled in-band: a returned string containing " - file" marks a
            ' rejected name.
            lValidatedFileName = CheckFileNameIsValid(lItem.Trim())
            If Not lValidatedFileName.Contains(" - file") Then
                lRetVal &= lValidatedFileName & "|"
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Cover Art Name Error: " & lValidatedFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The first bad name aborts the whole save, so nothing is written for any of the
                ' three settings.
                Exit Sub
            End If
        Next
        ' An empty list is not saved as empty; it falls back to a single default name.
        If lRetVal = "" Then lRetVal = "folder.jpg"

        For Each lItem In Me.MemoEditDiscArtNames.Lines
            Dim lValidatedFileName = lItem.Trim()
            If lValidatedFileName = "" Then Continue For

            lValidatedFileName = CheckFileNameIsValid(lItem.Trim())
            If Not lValidatedFileName.Contains(" - file") Then
                lDiscRetVal &= lValidatedFileName & "|"
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Disc Art Name Error: " & lValidatedFileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Next
        If lDiscRetVal = "" Then lDiscRetVal = "discart.png"

        ' Folder lines are only trimmed and de-blanked, with no existence or name check.
        For Each lItem In Me.MemoEditSearchFolders.Lines
            If lItem.Trim() = "" Then Continue For
            lRootRetVal &= lItem.Trim() & "|"
        Next

        ' The trailing pipe left by the loops is removed, e.g. "folder.jpg|cover.jpg|" is stored
        ' as "folder.jpg|cover.jpg".
        ConfigManager.Write("AlbumArtCoverFiles", lRetVal.TrimEnd("|"c))
        ConfigManager.Write("AlbumArtDiscartFiles", lDiscRetVal.TrimEnd("|"c))
        ConfigManager.Write("AlbumArtSearcFolders", lRootRetVal.TrimEnd("|"c))
        ConfigManager.Persist()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mFormCancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Browse to Album
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAddMusic_Click(sender As Object, e As EventArgs) Handles btnAddMusic.Click

        XtraFolderBrowserDialog1.Reset()
        XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        ' The untrimmed last folder is set first and is replaced by the trimmed path only if that
        ' directory exists.
        If Not mLastFolderSelected.Trim() = "" Then
            XtraFolderBrowserDialog1.SelectedPath = mLastFolderSelected
            If IO.Directory.Exists(mLastFolderSelected.Trim()) Then
                XtraFolderBrowserDialog1.SelectedPath = mLastFolderSelected.Trim()
            End If
        End If
        Try
            XtraFolderBrowserDialog1.DialogStyle = gFolderDialogStyle
            If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
                mLastFolderSelected = XtraFolderBrowserDialog1.SelectedPath
                ' Appends rather than replaces, so repeated browsing adds one folder per line.
                Me.MemoEditSearchFolders.Text = MemoEditSearchFolders.Text & mLastFolderSelected & vbNewLine
            End If
        Catch ex As Exception
            XtraMessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    Private Function CheckFileNameIsValid(pFileName As String) As String
        Dim lReturnValue As String
        Dim lCleanFileName = RemoveIllegalCharacters(pFileName, False)
        ' The length test uses the cleaned name: ".jpg" (4 characters) is rejected, while "a.jpg"
        ' (5) passes.
        If lCleanFileName.Length <= 4 Then
            lReturnValue = lCleanFileName & " - file name Invalid"
        ElseIf Not pFileName.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) And Not pFileName.EndsWith(".png", StringComparison.OrdinalIgnoreCase) Then
            lReturnValue = lCleanFileName & " - file Extension must be .jpg or .png"
        Else
            lReturnValue = lCleanFileName
        End If

        Return lReturnValue
    End Function

End Class
