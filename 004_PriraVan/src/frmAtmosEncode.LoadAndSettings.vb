' Sets up the Atmos encode form when it loads and keeps its settings: it upgrades the stored
' configuration once, builds an empty file table bound to the grid, formats the grid columns, and
' disables the encoder-option controls. It then restores saved preferences and fills the
' channel-layout list. GetPreferenceSettings and SaveEncodePreferenceSetting read and write the
' same ConfigManager keys, and each write is committed by Persist. Channel layouts come from a
' bundled zip unpacked under the Downloads known folder; GetChannelLayoutsFolder asks the user for
' a folder when none is usable and then calls GetChannelLayouts again. ResizeColumns shares the
' space left by the fixed-width columns between FileName and Folder on every resize.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports KnownFolderPaths

Partial Public Class frmAtmosEncode
	Inherits XtraForm


	Private Sub frmAtmosEncode_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' The existing manager is released before the upgrade rewrites isolated storage. It is
		' then reopened under the "PriraVan1" name, so every later read in this method sees
		' upgraded values. This must run before ReadFormSettings.
		If Not ConfigManager.ConfigUpgraded Then
			ConfigManager = Nothing
			Dim iConfigUpgrade As New clsAtmosHelperConfigUpdate()
			iConfigUpgrade.UpgradeIsolatedStorageConfig()
			ConfigManager = PriraVan.IsolatedStorage.ConfigurationManager.GetConfigurationManager("PriraVan1")

		End If

		' Form settings are restored before the grid is built, so the form size they set is in
		' place before ResizeColumns runs.
		ConfigManager.ReadFormSettings(Me, False)

		' Auto width stays off while the fixed widths below are assigned, and is switched back on
		' once every column is configured.
		GridView1.OptionsView.ColumnAutoWidth = False 'Need to build the gred first

		' The field names here must match the names GridView1.Columns is indexed by below and the
		' "FileName Folder" test in ResizeColumns. Every field is a String except ADMBWF, which is
		' a Boolean.
		mdtFiles = New DataTable

		With mdtFiles.Columns
			.Add("FileName", GetType(String))
			.Add("Folder", GetType(String))
			.Add("Channels", GetType(String))
			.Add("Rate", GetType(String))
			.Add("BitDepth", GetType(String))
			.Add("Duration", GetType(String))
			.Add("ADMBWF", GetType(Boolean))
		End With

		'empty datatable - get the detailed grid to display before filling
		GridControl1.DataSource = mdtFiles

		'Set up grids
		With GridView1
			' This indexing depends on the grid columns that were generated from the bound table's
			' fields, so it must come after the DataSource assignment.
			.Columns("FileName").Width = 170
			.Columns("FileName").Caption = "Media File Name"
			.Columns("FileName").OptionsColumn.ReadOnly = True
			.Columns("Folder").Width = 200
			.Columns("Folder").OptionsColumn.ReadOnly = True

			' Fixed-width columns scale with TextScaleFactor. For example, a factor of 1.5 gives
			' Channels a minimum of 90, a maximum of 105 and a width of 90. FileName and Folder
			' are left unfixed so ResizeColumns can share out the remaining space.
			.Columns("Channels").MinWidth = 60 * TextScaleFactor
			.Columns("Channels").MaxWidth = 70 * TextScaleFactor
			.Columns("Channels").Width = 60 * TextScaleFactor
			.Columns("Channels").OptionsColumn.FixedWidth = True
			.Columns("Channels").OptionsColumn.ReadOnly = True
			.Columns("Channels").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
			.Columns("Channels").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

			.Columns("Rate").MinWidth = 70 * TextScaleFactor
			.Columns("Rate").MaxWidth = 80 * TextScaleFactor
			.Columns("Rate").Width = 70 * TextScaleFactor
			.Columns("Rate").OptionsColumn.FixedWidth = True
			.Columns("Rate").Caption = "SampleRate"
			.Columns("Rate").OptionsColumn.ReadOnly = True
			.Columns("Rate").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
			.Columns("Rate").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

			.Columns("BitDepth").MinWidth = 60 * TextScaleFactor
			.Columns("BitDepth").MaxWidth = 70 * TextScaleFactor
			.Columns("BitDepth").Width = 60 * TextScaleFactor
			.Columns("BitDepth").OptionsColumn.FixedWidth = True
			.Columns("BitDepth").OptionsColumn.ReadOnly = True
			.Columns("BitDepth").AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
			.Columns("BitDepth").AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center

			.Columns("Duration").MinWidth = 80 * TextScaleFactor
			.Columns("Duration").MaxWidth = 90 * TextScaleFactor
			.Columns("Duration").Width = 80 * TextScaleFactor
			.Columns("Duration").OptionsColumn.FixedWidth = True
			.Columns("Duration").OptionsColumn.ReadOnly = True

			.Columns("ADMBWF").OptionsColumn.ReadOnly = True
			.Columns("ADMBWF").Caption = "ADM BWF"
			.Columns("ADMBWF").Width = 60 * TextScaleFactor
			.Columns("ADMBWF").OptionsColumn.FixedWidth = True


			' None of the fields defined above is a Date, so each of those columns gets the
			' Excel-style filter popup.
			For Each iColumn As GridColumn In .Columns

				If iColumn.ColumnType.Equals(GetType(Date)) Then
					iColumn.OptionsFilter.FilterPopupMode = FilterPopupMode.DateSmart
				Else
					iColumn.OptionsFilter.FilterPopupMode = FilterPopupMode.Excel
				End If

			Next
			.OptionsView.ColumnAutoWidth = True

		End With


		GridControl1.AllowDrop = True

		' When a beta version string is set, the label shows it in place of the release version.
		If gBetaVersionNumber = "" Then
			Label1.Text = "Version: " & gVersionNumber
		Else
			Label1.Text = "Version: " & gBetaVersionNumber
		End If

		' The encoder options start disabled and are only enabled by
		' chkUseDolbyDEE_CheckedChanged. This block must run before GetPreferenceSettings, because
		' restoring UseDEE as checked raises that handler and enables them again.
		lblFormat.Enabled = False
		cboFormat.Enabled = False
		blOptimiseBitRate.Enabled = False
		tsOptimiseBiteRate.Enabled = False
		lblBitrate.Enabled = False
		cboBitRate.Enabled = False
		lblPrependSilence.Enabled = False
		lblPrependUnit.Enabled = False
		spinPrepend.Enabled = False
		lblDRC.Enabled = False
		lblDialnorm.Enabled = False
		lblOutputTypes.Enabled = False
		cboDialNorm.Enabled = False
		cboDRC.Enabled = False
		lblOutputFolder.Enabled = False
		cboOutputFolder.Enabled = False
		chkOutputMKV.Enabled = False
		chkOutputM4A.Enabled = False
		chkOutputMP4.Enabled = False

		btnDecode.Enabled = True

		' Preferences are applied first and set cboChannelLayouts.Text to the last layout used.
		' GetChannelLayouts then clears the dropdown's items and refills them.
		GetPreferenceSettings()
		GetChannelLayouts()

	End Sub

	Private Sub frmAtmosEncode_Resize(sender As Object, e As EventArgs) Handles Me.Resize

		ResizeColumns()

	End Sub

	''' <summary>
	''' Available width is the column panel width minus the widths of visible columns other than
	''' FileName and Folder. When rows exist, that remainder is split evenly and then scaled by each
	''' column's share of the best-fit total. For example, 600 px remaining with best widths of 150
	''' and 450 gives FileName 300*0.25=75 and Folder 300*0.75=225.
	''' </summary>
	Private Sub ResizeColumns()

		Dim pColViewWidth As Integer = CType(GridView1.GetViewInfo(), GridViewInfo).ViewRects.ColumnPanelWidth
		Dim iResizeableColumns As New List(Of GridColumn)
		Dim pAutoSizeableColumnWidthTaken As Integer = 0
		Dim pautoSizeableColumnWidth As Integer

		For Each gCol As GridColumn In GridView1.Columns
			If gCol.Visible Then
				' This is a substring test against "FileName Folder". With the current fields it
				' matches only FileName and Folder.
				If "FileName Folder".Contains(gCol.FieldName) Then
					iResizeableColumns.Add(gCol)
				Else
					pAutoSizeableColumnWidthTaken += gCol.Width
				End If
			End If
		Next gCol

		pautoSizeableColumnWidth = pColViewWidth - pAutoSizeableColumnWidthTaken

		If GridView1.RowCount > 0 Then
			Dim iBestWidths As New List(Of Integer)
			Dim iTotalWidths As Integer = 0
			' This loop does not check Visible. Index i pairs each best width with an entry in
			' iResizeableColumns because both lists follow the GridView1.Columns order.
			For Each gCol As GridColumn In GridView1.Columns
				If "FileName Folder".Contains(gCol.FieldName) Then
					Dim pWidth As Integer = GridView1.CalcColumnBestWidth(gCol)
					iBestWidths.Add(pWidth)
					iTotalWidths += pWidth
				End If
			Next gCol

			Dim i As Integer = 0
			For Each item As GridColumn In iResizeableColumns
				Dim iWidth As Double = pautoSizeableColumnWidth / iResizeableColumns.Count 'Even spread
				item.Width = iWidth * (iBestWidths.Item(i) / iTotalWidths) 'Proration
				i += 1
			Next
		Else
			' With no rows there are no best-fit widths to compare, so the remainder is split
			' evenly.
			For Each item As GridColumn In iResizeableColumns
				item.Width = pautoSizeableColumnWidth / iResizeableColumns.Count
			Next
		End If

	End Sub

	''' <summary>
	''' Each key is read with a default for first runs, for example a frame rate of "24", a format
	''' of "Dolby TrueHD", a bitrate of "768" and 4 concurrent encodes. The values are then pushed
	''' into the controls. Boolean keys default to "0".
	''' </summary>
	Private Sub GetPreferenceSettings()

		_LastFolderSelected = ConfigManager.Read("LastConvertFolder", "")
		_LastChannelLayoutUsed = ConfigManager.Read("ChannelLayout", "")
		_ChannelLayoutDefsFolder = ConfigManager.Read("ChannelLayoutFolder", "")

		_LastEncodeFrameRate = ConfigManager.Read("LastEncodeFrameRate", "24")
		cboFrameRate.Text = _LastEncodeFrameRate
		cboChannelLayouts.Text = _LastChannelLayoutUsed


		_DolbyEncoderFolder = ConfigManager.Read("DolbyEncoderFolder", "")

		'Set up values
		_LastEncodeFormat = ConfigManager.Read("LastEncodeFormat", "Dolby TrueHD")
		_LastEncodeDatarate = ConfigManager.Read("LastEncodeRate", "768")
		_LastOpimisedDatarate = ConfigManager.ReadBoolean("LastOpimisedDatarate", "0")
		_LastDEE_DRC = ConfigManager.Read("LastDEE_DRC", "Music Light")
		_LastDEE_Dialnorm = ConfigManager.Read("LastDEE_Dialnorm", "No")
		_LastEncodePrePend = ConfigManager.Read("LastEncodePrePend", "0")
		_LastDEE_OutputFolder = ConfigManager.Read("LastDEE_OutputFolder", "Under Source in Sub-Folder")
		_LastOutputMKV = ConfigManager.ReadBoolean("LastOutputMKV", "0")
		_LastOutputM4A = ConfigManager.ReadBoolean("LastOutputM4A", "0")
		_LastOutputMP4 = ConfigManager.ReadBoolean("LastOutputMP4", "0")

		cboFormat.Text = _LastEncodeFormat
		tsOptimiseBiteRate.EditValue = _LastOpimisedDatarate
		cboBitRate.Text = _LastEncodeDatarate
		cboOutputFolder.Text = _LastDEE_OutputFolder
		cboDRC.Text = _LastDEE_DRC
		cboDialNorm.Text = _LastDEE_Dialnorm
		spinPrepend.Value = GetInt(_LastEncodePrePend)
		chkOutputMKV.Checked = _LastOutputMKV
		chkOutputM4A.Checked = _LastOutputM4A
		chkOutputMP4.Checked = _LastOutputMP4

		spinNoOfProcesses.Value = GetInt(ConfigManager.Read("ConcurrentEncodes", 4))

		' UseDEE is restored, and the locate button shown, only once an encoder folder has been
		' saved. SaveEncodePreferenceSetting writes UseDEE under the same condition.
		If _DolbyEncoderFolder <> "" Then
			chkUseDolbyDEE.Checked = ConfigManager.ReadBoolean("UseDEE", "0")
			btnGetDDELocation.Visible = True
			btnGetDDELocation.Enabled = True
		End If

		Try
			' Creates the EVDETRA working folder under the user's temp directory. A failure is
			' reported, but loading continues.
			Dim iTempFolder As String = Path.Combine(FileIO.SpecialDirectories.Temp, "EVDETRA")
			If Not Directory.Exists(iTempFolder) Then
				Directory.CreateDirectory(iTempFolder)
			End If

		Catch ex As Exception
			XtraMessageBox.Show("Error in Getting Temp folder: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub


	''' <summary>
	''' Writes back the encode-option keys that GetPreferenceSettings reads. A single Persist at the
	''' end commits them all. Frame rate, channel layout and last folder are not written here.
	''' </summary>
	Private Sub SaveEncodePreferenceSetting()
		'Update the program settings to.. and save

		ConfigManager.Write("LastEncodeFormat", cboFormat.Text)
		ConfigManager.Write("LastOpimisedDatarate", tsOptimiseBiteRate.EditValue) 'save as a string.
		ConfigManager.Write("LastEncodeRate", cboBitRate.Text)
		ConfigManager.Write("LastDEE_DRC", cboDRC.Text)
		ConfigManager.Write("LastDEE_Dialnorm", cboDialNorm.Text)
		ConfigManager.Write("LastDEE_DRC", cboDRC.Text)
		ConfigManager.Write("LastEncodePrePend", GetString(spinPrepend.Value))
		ConfigManager.Write("LastDEE_OutputFolder", cboOutputFolder.Text)
		ConfigManager.Write("LastOutputMKV", chkOutputMKV.Checked)
		ConfigManager.Write("LastOutputM4A", chkOutputM4A.Checked)
		ConfigManager.Write("LastOutputMP4", chkOutputMP4.Checked)

		' Stored as a string and read back through GetInt in GetPreferenceSettings.
		ConfigManager.Write("ConcurrentEncodes", GetInt(spinNoOfProcesses.Value).ToString)

		If _DolbyEncoderFolder <> "" Then
			ConfigManager.Write("UseDEE", chkUseDolbyDEE.Checked)
		End If

		ConfigManager.Persist()

	End Sub

	''' <summary>
	''' First stage: unpack the bundled layouts into Downloads\EVDETRA\ChannelLayouts, then store
	''' and persist that path. Any exception in this stage is swallowed, leaving
	''' _ChannelLayoutDefsFolder as read from config. The next stages validate the folder and list
	''' its subfolders.
	''' </summary>
	Private Sub GetChannelLayouts()

		Dim pChanneLayoutFolderExists As Boolean = False
		Dim pChannelLayoutFolderLocation As String
		Dim pKnownFolderPath As String = ""

		Try
			pKnownFolderPath = KnownFolders.GetPath(KnownFolder.Downloads)
			pChannelLayoutFolderLocation = Path.Combine(pKnownFolderPath, "EVDETRA", "ChannelLayouts")

			'This checks to see if the files have been updated but just check for the existance of the folder

			If Directory.Exists(pChannelLayoutFolderLocation) Then
				pChanneLayoutFolderExists = True

				' An existing folder is re-extracted, with overwrite, on each load until a
				' Version2.txt file exists in it.
				If Not File.Exists(Path.Combine(pKnownFolderPath, "EVDETRA", "ChannelLayouts", "Version2.txt")) Then
					Using iZipFile As ZipArchive = ZipFile.Open(Path.Combine(AppContext.BaseDirectory, "ChannelLayouts.zip"), ZipArchiveMode.Read)
						iZipFile.ExtractToDirectory(pChannelLayoutFolderLocation, True)
					End Using
				End If
			Else
				' When the folder is absent, it is created by extracting the zip without the
				' overwrite flag.
				Using iZipFile As ZipArchive = ZipFile.Open(Path.Combine(AppContext.BaseDirectory, "ChannelLayouts.zip"), ZipArchiveMode.Read)
					iZipFile.ExtractToDirectory(pChannelLayoutFolderLocation)
				End Using
			End If

			_ChannelLayoutDefsFolder = pChannelLayoutFolderLocation
			ConfigManager.Write("ChannelLayoutFolder", pChannelLayoutFolderLocation)
			ConfigManager.Persist()
		Catch ex As Exception

		End Try


		' Second stage: if the stored path is missing, the user is asked for a folder. If the path
		' is empty, the flag stays False and the message at the else branch below is shown.
		Try
			If _ChannelLayoutDefsFolder <> "" Then
				If Directory.Exists(_ChannelLayoutDefsFolder) Then
					pChanneLayoutFolderExists = True
				Else 'Need to get the folder
					' GetChannelLayoutsFolder calls GetChannelLayouts itself after a successful
					' pick, so the list may be filled by that nested call and again below.
					pChanneLayoutFolderExists = GetChannelLayoutsFolder(False)
				End If
			End If
		Catch ex As Exception

		End Try

		Try

			If pChanneLayoutFolderExists Then
				'We have a good folder, therefore clear the dropdown
				cboChannelLayouts.Properties.Items.Clear()

				'Get the list of files

				Try
					Dim diFolders As New DirectoryInfo(_ChannelLayoutDefsFolder)

					' Each visible, non-system subfolder is one channel layout, listed by folder
					' name only. Files in the folder are ignored.
					For Each diFolder As DirectoryInfo In diFolders.GetDirectories()
						If ((diFolder.Attributes And (FileAttributes.Hidden Or FileAttributes.System)) = 0) And (diFolder.Name <> "$RECYCLE.BIN") Then
							cboChannelLayouts.Properties.Items.Add(diFolder.Name)
						End If
					Next
				Catch ex As Exception
					XtraMessageBox.Show("Error in GetChannelLayouts: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try

			Else
				XtraMessageBox.Show("You must Set the location of the Channel Layout Definition folder on your PC", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		Catch ex As Exception
			XtraMessageBox.Show("Error in GetChannelLayouts: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

		End Try

	End Sub

	''' <summary>
	''' Create is enabled only when the popup closes normally (not cancelled), a non-empty layout is
	''' chosen, the grid has files, and the button still shows its create caption. Any other button
	''' state is left alone.
	''' </summary>
	Private Sub cboPlayChannels_CloseUp(sender As Object, e As CloseUpEventArgs) Handles cboChannelLayouts.CloseUp

		If e.CloseMode = PopupCloseMode.Normal Then
			If e.Value <> "" And GridView1.RowCount > 0 Then
				If btnCreate.Text = "Create Atmos Files" Then
					btnCreate.Enabled = True
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' A folder is needed when the stored path is empty, does not exist, or cannot be checked.
	''' pForceBrowseDialog skips the information message and always opens the browser. Returns True
	''' for a usable existing folder or a new pick. Returns False on cancel or error. A picked
	''' folder is saved, persisted and listed straight away, without checking that it contains
	''' layouts.
	''' </summary>
	Private Function GetChannelLayoutsFolder(Optional pForceBrowseDialog As Boolean = False) As Boolean

		Dim pNeedFolder As Boolean = False

		Try
			If _ChannelLayoutDefsFolder = "" Then
				pNeedFolder = True
			Else
				Try
					If Not Directory.Exists(_ChannelLayoutDefsFolder) Then
						pNeedFolder = True
					Else
						pNeedFolder = False
					End If
				Catch ex As Exception
					pNeedFolder = True
				End Try
			End If


			If pNeedFolder Or pForceBrowseDialog Then
				If Not pForceBrowseDialog Then
					XtraMessageBox.Show("You must Set the location of the Channel Layout Definition folder on your PC", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
				XtraFolderBrowserDialog1.Title = "Please select the Channel Layout Definition Folder"
				XtraFolderBrowserDialog1.Multiselect = False

				If XtraFolderBrowserDialog1.ShowDialog(Me) = DialogResult.OK Then
					Dim diCLFolder As New DirectoryInfo(XtraFolderBrowserDialog1.SelectedPath)
					_ChannelLayoutDefsFolder = diCLFolder.FullName
					ConfigManager.Write("ChannelLayoutFolder", _ChannelLayoutDefsFolder)
					ConfigManager.Persist()
					GetChannelLayouts()

					Return True
				Else
					XtraMessageBox.Show("You must Set the location Of the Channel Layout Definition folder on your PC", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Return False
				End If
			Else
				Return True
			End If

		Catch ex As Exception
			XtraMessageBox.Show("Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

			Return False
		End Try

	End Function

	''' <summary>
	''' Unchecking disables every encoder option. Checking first requires a usable encoder folder,
	''' asking through GetDDEFileLocation when the saved path is empty or missing. If that returns
	''' False, the options stay disabled.
	''' </summary>
	Private Sub chkUseDolbyDEE_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseDolbyDEE.CheckedChanged

		Dim pCanProceed As Boolean = False

		If Not chkUseDolbyDEE.Checked Then
			lblFormat.Enabled = False
			cboFormat.Enabled = False
			lblBitrate.Enabled = False
			blOptimiseBitRate.Enabled = False
			tsOptimiseBiteRate.Enabled = False
			cboBitRate.Enabled = False
			lblPrependSilence.Enabled = False
			lblPrependUnit.Enabled = False
			spinPrepend.Enabled = False
			lblDRC.Enabled = False
			lblDialnorm.Enabled = False
			lblOutputTypes.Enabled = False
			cboDialNorm.Enabled = False
			cboDRC.Enabled = False
			lblOutputFolder.Enabled = False
			cboOutputFolder.Enabled = False
			chkOutputMKV.Enabled = False
			chkOutputM4A.Enabled = False
			chkOutputMP4.Enabled = False
		Else

			If _DolbyEncoderFolder = "" Then
				pCanProceed = GetDDEFileLocation(False)
			Else
				If Not Directory.Exists(_DolbyEncoderFolder) Then
					pCanProceed = GetDDEFileLocation(False)
				Else
					pCanProceed = True
				End If
			End If

			' The bitrate and optimise-bitrate controls are not touched here. They keep the
			' disabled state set at load.
			If pCanProceed Then
				lblFormat.Enabled = True
				cboFormat.Enabled = True
				lblPrependSilence.Enabled = True
				lblPrependUnit.Enabled = True
				spinPrepend.Enabled = True
				lblDRC.Enabled = True
				lblDialnorm.Enabled = True
				lblOutputTypes.Enabled = True
				cboDialNorm.Enabled = True
				cboDRC.Enabled = True
				lblOutputFolder.Enabled = True
				cboOutputFolder.Enabled = True
				chkOutputMKV.Enabled = True
				chkOutputM4A.Enabled = True
				chkOutputMP4.Enabled = True
			End If
		End If

	End Sub

End Class
