Partial Class frmFileManager
	Inherits DevExpress.XtraEditors.XtraForm

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileManager))
        Dim SQLiteConnectionParameters1 As DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters = New DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters()
        Dim SelectQuery1 As DevExpress.DataAccess.Sql.SelectQuery = New DevExpress.DataAccess.Sql.SelectQuery()
        Dim Column1 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression1 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Table1 As DevExpress.DataAccess.Sql.Table = New DevExpress.DataAccess.Sql.Table()
        Dim Column2 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression2 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column3 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression3 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column4 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression4 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column5 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression5 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column6 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression6 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column7 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression7 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column8 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression8 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column9 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression9 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column10 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression10 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column11 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression11 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column12 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression12 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column13 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression13 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column14 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression14 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column15 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression15 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column16 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression16 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column17 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression17 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column18 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression18 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column19 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression19 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting1 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression20 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting2 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression21 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting3 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression22 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim SQLiteConnectionParameters2 As DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters = New DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters()
        Dim SelectQuery2 As DevExpress.DataAccess.Sql.SelectQuery = New DevExpress.DataAccess.Sql.SelectQuery()
        Dim AllColumns1 As DevExpress.DataAccess.Sql.AllColumns = New DevExpress.DataAccess.Sql.AllColumns()
        Dim Table2 As DevExpress.DataAccess.Sql.Table = New DevExpress.DataAccess.Sql.Table()
        Dim Column20 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression23 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column21 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression24 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column22 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression25 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column23 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression26 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column24 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression27 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column25 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression28 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column26 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression29 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column27 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression30 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column28 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression31 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column29 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression32 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column30 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression33 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column31 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression34 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column32 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression35 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column33 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression36 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting4 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression37 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting5 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression38 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting6 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression39 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim SQLiteConnectionParameters3 As DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters = New DevExpress.DataAccess.ConnectionParameters.SQLiteConnectionParameters()
        Dim SelectQuery3 As DevExpress.DataAccess.Sql.SelectQuery = New DevExpress.DataAccess.Sql.SelectQuery()
        Dim Column34 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression40 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Table3 As DevExpress.DataAccess.Sql.Table = New DevExpress.DataAccess.Sql.Table()
        Dim Column35 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression41 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column36 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression42 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column37 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression43 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column38 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression44 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column39 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression45 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column40 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression46 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column41 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression47 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column42 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression48 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column43 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression49 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column44 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression50 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column45 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression51 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column46 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression52 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column47 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression53 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column48 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression54 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column49 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression55 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column50 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression56 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column51 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression57 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column52 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression58 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting7 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression59 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting8 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression60 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim SelectQuery4 As DevExpress.DataAccess.Sql.SelectQuery = New DevExpress.DataAccess.Sql.SelectQuery()
        Dim Column53 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression61 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Table4 As DevExpress.DataAccess.Sql.Table = New DevExpress.DataAccess.Sql.Table()
        Dim Column54 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression62 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column55 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression63 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column56 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression64 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column57 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression65 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column58 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression66 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column59 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression67 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column60 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression68 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column61 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression69 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column62 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression70 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column63 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression71 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column64 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression72 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column65 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression73 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Column66 As DevExpress.DataAccess.Sql.Column = New DevExpress.DataAccess.Sql.Column()
        Dim ColumnExpression74 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Dim Sorting9 As DevExpress.DataAccess.Sql.Sorting = New DevExpress.DataAccess.Sql.Sorting()
        Dim ColumnExpression75 As DevExpress.DataAccess.Sql.ColumnExpression = New DevExpress.DataAccess.Sql.ColumnExpression()
        Me.btnExportCSV = New DevExpress.XtraEditors.SimpleButton()
        Me.btnScan = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopy = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExit = New DevExpress.XtraEditors.SimpleButton()
        Me.lblDest = New DevExpress.XtraEditors.LabelControl()
        Me.txtDestination = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.ProgressBar1 = New DevExpress.XtraEditors.ProgressBarControl()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.barBtnSources = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.bnarBtnImportCSV = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnDeleteSelectedFromDest = New DevExpress.XtraBars.BarButtonItem()
        Me.barBtnPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.barBtnSelect = New DevExpress.XtraBars.BarButtonItem()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.lblDriveSpace = New DevExpress.XtraEditors.LabelControl()
        Me.chkShowAlreadyInDestination = New DevExpress.XtraEditors.CheckEdit()
        Me.cboSetSourceType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblSourceType = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.MarqueeProgressBarControl1 = New DevExpress.XtraEditors.MarqueeProgressBarControl()
        Me.lblCurrentFolder = New DevExpress.XtraEditors.LabelControl()
        Me.lblProgressInfo = New DevExpress.XtraEditors.LabelControl()
        Me.chkGetCodecInfo = New DevExpress.XtraEditors.CheckEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FormAssistant1 = New DevExpress.XtraBars.FormAssistant()
        Me.AlertControl1 = New DevExpress.XtraBars.Alerter.AlertControl(Me.components)
        Me.btnExportToExcel = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraFolderBrowserDialog1 = New DevExpress.XtraEditors.XtraFolderBrowserDialog(Me.components)
        Me.XtraOpenExcelFileDialog = New DevExpress.XtraEditors.XtraOpenFileDialog(Me.components)
        Me.chkHideColumns = New DevExpress.XtraEditors.CheckEdit()
        Me.btnExportToPDF = New DevExpress.XtraEditors.SimpleButton()
        Me.chkShowSearchBox = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAddFolderFiles = New DevExpress.XtraEditors.CheckEdit()
        Me.btnRenameFolders = New DevExpress.XtraEditors.SimpleButton()
        Me.chkOnlyForFirstFileInFolder = New DevExpress.XtraEditors.CheckEdit()
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.chkShowAllGridGroups = New DevExpress.XtraEditors.CheckEdit()
        Me.btnPrint = New DevExpress.XtraEditors.SimpleButton()
        Me.SqlDataSourceMusic = New DevExpress.DataAccess.Sql.SqlDataSource(Me.components)
        Me.SqlDataSourceMusicVideos = New DevExpress.DataAccess.Sql.SqlDataSource(Me.components)
        Me.SqlDataSourceMovies = New DevExpress.DataAccess.Sql.SqlDataSource(Me.components)
        Me.SqlDataSourceTVSeries = New DevExpress.DataAccess.Sql.SqlDataSource(Me.components)
        Me.btnUpdateMKVStats = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowAlreadyInDestination.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSetSourceType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkGetCodecInfo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkHideColumns.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowSearchBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAddFolderFiles.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkOnlyForFirstFileInFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkShowAllGridGroups.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExportCSV
        '
        Me.btnExportCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportCSV.Location = New System.Drawing.Point(1079, 38)
        Me.btnExportCSV.Name = "btnExportCSV"
        Me.btnExportCSV.Size = New System.Drawing.Size(81, 24)
        Me.btnExportCSV.TabIndex = 3
        Me.btnExportCSV.Text = "Export to CSV"
        '
        'btnScan
        '
        Me.btnScan.Location = New System.Drawing.Point(194, 39)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(81, 23)
        Me.btnScan.TabIndex = 4
        Me.btnScan.Text = "Scan Source"
        Me.btnScan.ToolTip = "Search all Source folder recursively and get media data (long process)"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(600, 17)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(77, 24)
        Me.btnCopy.TabIndex = 6
        Me.btnCopy.Text = "Copy"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(688, 672)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Stop Processing"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(1079, 672)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(81, 24)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "Exit"
        '
        'lblDest
        '
        Me.lblDest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDest.Location = New System.Drawing.Point(5, 22)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(91, 13)
        Me.lblDest.TabIndex = 22
        Me.lblDest.Text = "Destination Folder:"
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.Location = New System.Drawing.Point(122, 18)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(389, 28)
        Me.txtDestination.TabIndex = 21
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.Location = New System.Drawing.Point(517, 17)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(77, 24)
        Me.btnBrowse.TabIndex = 23
        Me.btnBrowse.Text = "Browse"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(122, 44)
        Me.ProgressBar1.MenuManager = Me.BarManager1
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Properties.AutoHeight = True
        Me.ProgressBar1.Properties.ShowTitle = True
        Me.ProgressBar1.Size = New System.Drawing.Size(389, 20)
        Me.ProgressBar1.TabIndex = 26
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.barBtnSources, Me.barBtnSelect, Me.barBtnPreferences, Me.BarButtonItem1, Me.BarSubItem1, Me.bnarBtnImportCSV, Me.barBtnDeleteSelectedFromDest})
        Me.BarManager1.MainMenu = Me.Bar2
        Me.BarManager1.MaxItemId = 7
        '
        'Bar2
        '
        Me.Bar2.BarName = "Main menu"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnSources), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnPreferences)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.Text = "Main menu"
        '
        'barBtnSources
        '
        Me.barBtnSources.Caption = "Sources"
        Me.barBtnSources.Id = 0
        Me.barBtnSources.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.barBtnSources.ItemAppearance.Normal.Options.UseFont = True
        Me.barBtnSources.Name = "barBtnSources"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Select"
        Me.BarSubItem1.Id = 4
        Me.BarSubItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.BarSubItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bnarBtnImportCSV), New DevExpress.XtraBars.LinkPersistInfo(Me.barBtnDeleteSelectedFromDest)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'bnarBtnImportCSV
        '
        Me.bnarBtnImportCSV.Caption = "Import CSV && Select"
        Me.bnarBtnImportCSV.Id = 5
        Me.bnarBtnImportCSV.Name = "bnarBtnImportCSV"
        '
        'barBtnDeleteSelectedFromDest
        '
        Me.barBtnDeleteSelectedFromDest.Caption = "Delete Selected from Destination"
        Me.barBtnDeleteSelectedFromDest.Id = 6
        Me.barBtnDeleteSelectedFromDest.Name = "barBtnDeleteSelectedFromDest"
        '
        'barBtnPreferences
        '
        Me.barBtnPreferences.Caption = "Preferences"
        Me.barBtnPreferences.Id = 2
        Me.barBtnPreferences.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.barBtnPreferences.ItemAppearance.Normal.Options.UseFont = True
        Me.barBtnPreferences.Name = "barBtnPreferences"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(1172, 36)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 728)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(1172, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 36)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 692)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1172, 36)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 692)
        '
        'barBtnSelect
        '
        Me.barBtnSelect.ActAsDropDown = True
        Me.barBtnSelect.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.barBtnSelect.Caption = "Select" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Import CSV && Select" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Delete Selected from Destination"
        Me.barBtnSelect.DropDownControl = Me.PopupMenu1
        Me.barBtnSelect.Id = 1
        Me.barBtnSelect.Name = "barBtnSelect"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Manager = Me.BarManager1
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Import CSV & Select"
        Me.BarButtonItem1.Id = 3
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'lblDriveSpace
        '
        Me.lblDriveSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDriveSpace.Location = New System.Drawing.Point(5, 5)
        Me.lblDriveSpace.Name = "lblDriveSpace"
        Me.lblDriveSpace.Size = New System.Drawing.Size(45, 13)
        Me.lblDriveSpace.TabIndex = 27
        Me.lblDriveSpace.Text = "Selected:"
        '
        'chkShowAlreadyInDestination
        '
        Me.chkShowAlreadyInDestination.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAlreadyInDestination.Enabled = False
        Me.chkShowAlreadyInDestination.Location = New System.Drawing.Point(689, 702)
        Me.chkShowAlreadyInDestination.Name = "chkShowAlreadyInDestination"
        Me.chkShowAlreadyInDestination.Properties.Caption = "Show Albums In Destination Folders"
        Me.chkShowAlreadyInDestination.Size = New System.Drawing.Size(211, 22)
        Me.chkShowAlreadyInDestination.TabIndex = 28
        '
        'cboSetSourceType
        '
        Me.cboSetSourceType.AllowDrop = True
        Me.cboSetSourceType.Location = New System.Drawing.Point(78, 41)
        Me.cboSetSourceType.Name = "cboSetSourceType"
        Me.cboSetSourceType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Down)})
        Me.cboSetSourceType.Properties.DropDownRows = 5
        Me.cboSetSourceType.Properties.Sorted = True
        Me.cboSetSourceType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboSetSourceType.Size = New System.Drawing.Size(110, 28)
        Me.cboSetSourceType.TabIndex = 30
        '
        'lblSourceType
        '
        Me.lblSourceType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSourceType.Location = New System.Drawing.Point(5, 44)
        Me.lblSourceType.Name = "lblSourceType"
        Me.lblSourceType.Size = New System.Drawing.Size(64, 13)
        Me.lblSourceType.TabIndex = 31
        Me.lblSourceType.Text = "Source Type:"
        '
        'pnlBottom
        '
        Me.pnlBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlBottom.Controls.Add(Me.MarqueeProgressBarControl1)
        Me.pnlBottom.Controls.Add(Me.lblCurrentFolder)
        Me.pnlBottom.Controls.Add(Me.lblProgressInfo)
        Me.pnlBottom.Controls.Add(Me.txtDestination)
        Me.pnlBottom.Controls.Add(Me.btnCopy)
        Me.pnlBottom.Controls.Add(Me.btnBrowse)
        Me.pnlBottom.Controls.Add(Me.lblDriveSpace)
        Me.pnlBottom.Controls.Add(Me.lblDest)
        Me.pnlBottom.Controls.Add(Me.ProgressBar1)
        Me.pnlBottom.Location = New System.Drawing.Point(0, 655)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(682, 73)
        Me.pnlBottom.TabIndex = 32
        '
        'MarqueeProgressBarControl1
        '
        Me.MarqueeProgressBarControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarqueeProgressBarControl1.EditValue = 0
        Me.MarqueeProgressBarControl1.Location = New System.Drawing.Point(122, 5)
        Me.MarqueeProgressBarControl1.Name = "MarqueeProgressBarControl1"
        Me.MarqueeProgressBarControl1.Size = New System.Drawing.Size(389, 8)
        Me.MarqueeProgressBarControl1.TabIndex = 115
        Me.MarqueeProgressBarControl1.Visible = False
        '
        'lblCurrentFolder
        '
        Me.lblCurrentFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentFolder.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblCurrentFolder.Location = New System.Drawing.Point(5, 48)
        Me.lblCurrentFolder.Name = "lblCurrentFolder"
        Me.lblCurrentFolder.Size = New System.Drawing.Size(111, 13)
        Me.lblCurrentFolder.TabIndex = 39
        Me.lblCurrentFolder.Text = "Current Folder"
        '
        'lblProgressInfo
        '
        Me.lblProgressInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProgressInfo.Location = New System.Drawing.Point(5, 41)
        Me.lblProgressInfo.Name = "lblProgressInfo"
        Me.lblProgressInfo.Size = New System.Drawing.Size(42, 13)
        Me.lblProgressInfo.TabIndex = 38
        Me.lblProgressInfo.Text = "Progress"
        '
        'chkGetCodecInfo
        '
        Me.chkGetCodecInfo.Location = New System.Drawing.Point(342, 32)
        Me.chkGetCodecInfo.Name = "chkGetCodecInfo"
        Me.chkGetCodecInfo.Properties.Caption = "Get Video && Audio Codecs (Slower)"
        Me.chkGetCodecInfo.Size = New System.Drawing.Size(203, 22)
        Me.chkGetCodecInfo.TabIndex = 33
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridControl1.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridControl1.Location = New System.Drawing.Point(0, 76)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(1172, 581)
        Me.GridControl1.TabIndex = 37
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.Appearance.Row.Options.UseFont = True
        Me.GridView1.AppearancePrint.Row.Font = New System.Drawing.Font("Consolas", 8.25!)
        Me.GridView1.AppearancePrint.Row.Options.UseFont = True
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsFilter.ColumnFilterPopupMode = DevExpress.XtraGrid.Columns.ColumnFilterPopupMode.Excel
        Me.GridView1.OptionsPrint.PrintDetails = True
        Me.GridView1.OptionsPrint.PrintVertLines = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'AlertControl1
        '
        Me.AlertControl1.AutoFormDelay = 6000
        Me.AlertControl1.ShowPinButton = False
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportToExcel.Location = New System.Drawing.Point(992, 38)
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(81, 24)
        Me.btnExportToExcel.TabIndex = 43
        Me.btnExportToExcel.Text = "Export to Excel"
        '
        'XtraFolderBrowserDialog1
        '
        Me.XtraFolderBrowserDialog1.DialogStyle = DevExpress.Utils.CommonDialogs.FolderBrowserDialogStyle.XP
        Me.XtraFolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.XtraFolderBrowserDialog1.ShowNewFolderButton = False
        Me.XtraFolderBrowserDialog1.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'XtraOpenExcelFileDialog
        '
        Me.XtraOpenExcelFileDialog.FileName = Nothing
        Me.XtraOpenExcelFileDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        '
        'chkHideColumns
        '
        Me.chkHideColumns.Location = New System.Drawing.Point(714, 32)
        Me.chkHideColumns.Name = "chkHideColumns"
        Me.chkHideColumns.Properties.Caption = "Hide Columns"
        Me.chkHideColumns.Size = New System.Drawing.Size(116, 22)
        Me.chkHideColumns.TabIndex = 48
        '
        'btnExportToPDF
        '
        Me.btnExportToPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportToPDF.Location = New System.Drawing.Point(905, 38)
        Me.btnExportToPDF.Name = "btnExportToPDF"
        Me.btnExportToPDF.Size = New System.Drawing.Size(81, 24)
        Me.btnExportToPDF.TabIndex = 53
        Me.btnExportToPDF.Text = "Export/Print"
        '
        'chkShowSearchBox
        '
        Me.chkShowSearchBox.Location = New System.Drawing.Point(714, 53)
        Me.chkShowSearchBox.MenuManager = Me.BarManager1
        Me.chkShowSearchBox.Name = "chkShowSearchBox"
        Me.chkShowSearchBox.Properties.Caption = "Show Grid Search"
        Me.chkShowSearchBox.Size = New System.Drawing.Size(116, 22)
        Me.chkShowSearchBox.TabIndex = 58
        '
        'chkAddFolderFiles
        '
        Me.chkAddFolderFiles.Location = New System.Drawing.Point(551, 32)
        Me.chkAddFolderFiles.Name = "chkAddFolderFiles"
        Me.chkAddFolderFiles.Properties.Caption = "Add Tracklist to Grid"
        Me.chkAddFolderFiles.Size = New System.Drawing.Size(157, 22)
        Me.chkAddFolderFiles.TabIndex = 63
        Me.chkAddFolderFiles.Visible = False
        '
        'btnRenameFolders
        '
        Me.btnRenameFolders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRenameFolders.Location = New System.Drawing.Point(974, 672)
        Me.btnRenameFolders.Name = "btnRenameFolders"
        Me.btnRenameFolders.Size = New System.Drawing.Size(95, 24)
        Me.btnRenameFolders.TabIndex = 68
        Me.btnRenameFolders.Text = "Rename Folders"
        Me.btnRenameFolders.Visible = False
        '
        'chkOnlyForFirstFileInFolder
        '
        Me.chkOnlyForFirstFileInFolder.Location = New System.Drawing.Point(354, 53)
        Me.chkOnlyForFirstFileInFolder.Name = "chkOnlyForFirstFileInFolder"
        Me.chkOnlyForFirstFileInFolder.Properties.Caption = "Only for First media file in folder"
        Me.chkOnlyForFirstFileInFolder.Size = New System.Drawing.Size(191, 22)
        Me.chkOnlyForFirstFileInFolder.TabIndex = 73
        '
        'btnRefresh
        '
        Me.btnRefresh.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnRefresh.ImageOptions.SvgImage = CType(resources.GetObject("btnRefresh.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnRefresh.Location = New System.Drawing.Point(281, 34)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(32, 32)
        Me.btnRefresh.TabIndex = 78
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.ToolTip = "Check for new  (& renamed), deleted media folders or changed media files"
        '
        'chkShowAllGridGroups
        '
        Me.chkShowAllGridGroups.Location = New System.Drawing.Point(551, 52)
        Me.chkShowAllGridGroups.Name = "chkShowAllGridGroups"
        Me.chkShowAllGridGroups.Properties.Caption = "Show All Traklists"
        Me.chkShowAllGridGroups.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowAllGridGroups.Size = New System.Drawing.Size(157, 22)
        Me.chkShowAllGridGroups.TabIndex = 83
        Me.chkShowAllGridGroups.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.ImageOptions.Location = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnPrint.ImageOptions.SvgImage = CType(resources.GetObject("btnPrint.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.btnPrint.Location = New System.Drawing.Point(867, 34)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnPrint.Size = New System.Drawing.Size(32, 32)
        Me.btnPrint.TabIndex = 88
        Me.btnPrint.Text = "Report"
        Me.btnPrint.ToolTip = "Advanced Report with cover/poster images"
        '
        'SqlDataSourceMusic
        '
        SQLiteConnectionParameters1.FileName = "C:\Users\jdoe\AppData\Roaming\Music Media Helper\MMHMedia_v2.db"
        Me.SqlDataSourceMusic.ConnectionParameters = SQLiteConnectionParameters1
        Me.SqlDataSourceMusic.Name = "SqlDataSourceMusic"
        ColumnExpression1.ColumnName = "AlbumId"
        Table1.MetaSerializable = "<Meta X=""30"" Y=""30"" Width=""125"" Height=""443"" />"
        Table1.Name = "Albums"
        ColumnExpression1.Table = Table1
        Column1.Expression = ColumnExpression1
        ColumnExpression2.ColumnName = "AlbumName"
        ColumnExpression2.Table = Table1
        Column2.Expression = ColumnExpression2
        ColumnExpression3.ColumnName = "AlbumKey"
        ColumnExpression3.Table = Table1
        Column3.Expression = ColumnExpression3
        ColumnExpression4.ColumnName = "Artist"
        ColumnExpression4.Table = Table1
        Column4.Expression = ColumnExpression4
        ColumnExpression5.ColumnName = "Year"
        ColumnExpression5.Table = Table1
        Column5.Expression = ColumnExpression5
        ColumnExpression6.ColumnName = "Comment"
        ColumnExpression6.Table = Table1
        Column6.Expression = ColumnExpression6
        ColumnExpression7.ColumnName = "DR"
        ColumnExpression7.Table = Table1
        Column7.Expression = ColumnExpression7
        ColumnExpression8.ColumnName = "Tracks"
        ColumnExpression8.Table = Table1
        Column8.Expression = ColumnExpression8
        ColumnExpression9.ColumnName = "TracksAsText"
        ColumnExpression9.Table = Table1
        Column9.Expression = ColumnExpression9
        ColumnExpression10.ColumnName = "Media"
        ColumnExpression10.Table = Table1
        Column10.Expression = ColumnExpression10
        ColumnExpression11.ColumnName = "Video"
        ColumnExpression11.Table = Table1
        Column11.Expression = ColumnExpression11
        ColumnExpression12.ColumnName = "Audio"
        ColumnExpression12.Table = Table1
        Column12.Expression = ColumnExpression12
        ColumnExpression13.ColumnName = "Folder"
        ColumnExpression13.Table = Table1
        Column13.Expression = ColumnExpression13
        ColumnExpression14.ColumnName = "Source"
        ColumnExpression14.Table = Table1
        Column14.Expression = ColumnExpression14
        ColumnExpression15.ColumnName = "MediaDate"
        ColumnExpression15.Table = Table1
        Column15.Expression = ColumnExpression15
        ColumnExpression16.ColumnName = "MediaSize"
        ColumnExpression16.Table = Table1
        Column16.Expression = ColumnExpression16
        ColumnExpression17.ColumnName = "Hash"
        ColumnExpression17.Table = Table1
        Column17.Expression = ColumnExpression17
        ColumnExpression18.ColumnName = "Poster"
        ColumnExpression18.Table = Table1
        Column18.Expression = ColumnExpression18
        ColumnExpression19.ColumnName = "PosterSize"
        ColumnExpression19.Table = Table1
        Column19.Expression = ColumnExpression19
        SelectQuery1.Columns.Add(Column1)
        SelectQuery1.Columns.Add(Column2)
        SelectQuery1.Columns.Add(Column3)
        SelectQuery1.Columns.Add(Column4)
        SelectQuery1.Columns.Add(Column5)
        SelectQuery1.Columns.Add(Column6)
        SelectQuery1.Columns.Add(Column7)
        SelectQuery1.Columns.Add(Column8)
        SelectQuery1.Columns.Add(Column9)
        SelectQuery1.Columns.Add(Column10)
        SelectQuery1.Columns.Add(Column11)
        SelectQuery1.Columns.Add(Column12)
        SelectQuery1.Columns.Add(Column13)
        SelectQuery1.Columns.Add(Column14)
        SelectQuery1.Columns.Add(Column15)
        SelectQuery1.Columns.Add(Column16)
        SelectQuery1.Columns.Add(Column17)
        SelectQuery1.Columns.Add(Column18)
        SelectQuery1.Columns.Add(Column19)
        SelectQuery1.Name = "Albums"
        ColumnExpression20.ColumnName = "Artist"
        ColumnExpression20.Table = Table1
        Sorting1.Expression = ColumnExpression20
        ColumnExpression21.ColumnName = "AlbumName"
        ColumnExpression21.Table = Table1
        Sorting2.Expression = ColumnExpression21
        ColumnExpression22.ColumnName = "Year"
        ColumnExpression22.Table = Table1
        Sorting3.Expression = ColumnExpression22
        SelectQuery1.Sorting.Add(Sorting1)
        SelectQuery1.Sorting.Add(Sorting2)
        SelectQuery1.Sorting.Add(Sorting3)
        SelectQuery1.Tables.Add(Table1)
        Me.SqlDataSourceMusic.Queries.AddRange(New DevExpress.DataAccess.Sql.SqlQuery() {SelectQuery1})
        Me.SqlDataSourceMusic.ResultSchemaSerializable = resources.GetString("SqlDataSourceMusic.ResultSchemaSerializable")
        '
        'SqlDataSourceMusicVideos
        '
        SQLiteConnectionParameters2.FileName = "C:\Users\jdoe\AppData\Roaming\Music Media Helper\MMHMedia_v2.db"
        Me.SqlDataSourceMusicVideos.ConnectionParameters = SQLiteConnectionParameters2
        Me.SqlDataSourceMusicVideos.Name = "SqlDataSourceMusicVideos"
        Table2.MetaSerializable = "<Meta X=""30"" Y=""30"" Width=""125"" Height=""403"" />"
        Table2.Name = "MusicVideos"
        AllColumns1.Table = Table2
        ColumnExpression23.ColumnName = "AlbumName"
        ColumnExpression23.Table = Table2
        Column20.Expression = ColumnExpression23
        ColumnExpression24.ColumnName = "Artist"
        ColumnExpression24.Table = Table2
        Column21.Expression = ColumnExpression24
        ColumnExpression25.ColumnName = "Year"
        ColumnExpression25.Table = Table2
        Column22.Expression = ColumnExpression25
        ColumnExpression26.ColumnName = "Tracks"
        ColumnExpression26.Table = Table2
        Column23.Expression = ColumnExpression26
        ColumnExpression27.ColumnName = "TracksAsText"
        ColumnExpression27.Table = Table2
        Column24.Expression = ColumnExpression27
        ColumnExpression28.ColumnName = "Media"
        ColumnExpression28.Table = Table2
        Column25.Expression = ColumnExpression28
        ColumnExpression29.ColumnName = "Video"
        ColumnExpression29.Table = Table2
        Column26.Expression = ColumnExpression29
        ColumnExpression30.ColumnName = "Audio"
        ColumnExpression30.Table = Table2
        Column27.Expression = ColumnExpression30
        ColumnExpression31.ColumnName = "Folder"
        ColumnExpression31.Table = Table2
        Column28.Expression = ColumnExpression31
        ColumnExpression32.ColumnName = "Source"
        ColumnExpression32.Table = Table2
        Column29.Expression = ColumnExpression32
        ColumnExpression33.ColumnName = "MediaDate"
        ColumnExpression33.Table = Table2
        Column30.Expression = ColumnExpression33
        ColumnExpression34.ColumnName = "MediaSize"
        ColumnExpression34.Table = Table2
        Column31.Expression = ColumnExpression34
        ColumnExpression35.ColumnName = "Poster"
        ColumnExpression35.Table = Table2
        Column32.Expression = ColumnExpression35
        ColumnExpression36.ColumnName = "PosterSize"
        ColumnExpression36.Table = Table2
        Column33.Expression = ColumnExpression36
        SelectQuery2.Columns.Add(AllColumns1)
        SelectQuery2.Columns.Add(Column20)
        SelectQuery2.Columns.Add(Column21)
        SelectQuery2.Columns.Add(Column22)
        SelectQuery2.Columns.Add(Column23)
        SelectQuery2.Columns.Add(Column24)
        SelectQuery2.Columns.Add(Column25)
        SelectQuery2.Columns.Add(Column26)
        SelectQuery2.Columns.Add(Column27)
        SelectQuery2.Columns.Add(Column28)
        SelectQuery2.Columns.Add(Column29)
        SelectQuery2.Columns.Add(Column30)
        SelectQuery2.Columns.Add(Column31)
        SelectQuery2.Columns.Add(Column32)
        SelectQuery2.Columns.Add(Column33)
        SelectQuery2.Name = "MusicVideos"
        ColumnExpression37.ColumnName = "Artist"
        ColumnExpression37.Table = Table2
        Sorting4.Expression = ColumnExpression37
        ColumnExpression38.ColumnName = "AlbumName"
        ColumnExpression38.Table = Table2
        Sorting5.Expression = ColumnExpression38
        ColumnExpression39.ColumnName = "Year"
        ColumnExpression39.Table = Table2
        Sorting6.Expression = ColumnExpression39
        SelectQuery2.Sorting.Add(Sorting4)
        SelectQuery2.Sorting.Add(Sorting5)
        SelectQuery2.Sorting.Add(Sorting6)
        SelectQuery2.Tables.Add(Table2)
        Me.SqlDataSourceMusicVideos.Queries.AddRange(New DevExpress.DataAccess.Sql.SqlQuery() {SelectQuery2})
        Me.SqlDataSourceMusicVideos.ResultSchemaSerializable = resources.GetString("SqlDataSourceMusicVideos.ResultSchemaSerializable")
        '
        'SqlDataSourceMovies
        '
        SQLiteConnectionParameters3.FileName = "C:\Users\jdoe\AppData\Roaming\Music Media Helper\MMHMedia_v4.db"
        Me.SqlDataSourceMovies.ConnectionParameters = SQLiteConnectionParameters3
        Me.SqlDataSourceMovies.Name = "SqlDataSourceMovies"
        ColumnExpression40.ColumnName = "MovieName"
        Table3.MetaSerializable = "<Meta X=""30"" Y=""30"" Width=""125"" Height=""524"" />"
        Table3.Name = "Movies"
        ColumnExpression40.Table = Table3
        Column34.Expression = ColumnExpression40
        ColumnExpression41.ColumnName = "Year"
        ColumnExpression41.Table = Table3
        Column35.Expression = ColumnExpression41
        ColumnExpression42.ColumnName = "Video"
        ColumnExpression42.Table = Table3
        Column36.Expression = ColumnExpression42
        ColumnExpression43.ColumnName = "Audio"
        ColumnExpression43.Table = Table3
        Column37.Expression = ColumnExpression43
        ColumnExpression44.ColumnName = "Genre"
        ColumnExpression44.Table = Table3
        Column38.Expression = ColumnExpression44
        ColumnExpression45.ColumnName = "Cast"
        ColumnExpression45.Table = Table3
        Column39.Expression = ColumnExpression45
        ColumnExpression46.ColumnName = "Directed"
        ColumnExpression46.Table = Table3
        Column40.Expression = ColumnExpression46
        ColumnExpression47.ColumnName = "IMDB"
        ColumnExpression47.Table = Table3
        Column41.Expression = ColumnExpression47
        ColumnExpression48.ColumnName = "Runtime"
        ColumnExpression48.Table = Table3
        Column42.Expression = ColumnExpression48
        ColumnExpression49.ColumnName = "NFOinfo"
        ColumnExpression49.Table = Table3
        Column43.Expression = ColumnExpression49
        ColumnExpression50.ColumnName = "Media"
        ColumnExpression50.Table = Table3
        Column44.Expression = ColumnExpression50
        ColumnExpression51.ColumnName = "Folder"
        ColumnExpression51.Table = Table3
        Column45.Expression = ColumnExpression51
        ColumnExpression52.ColumnName = "Source"
        ColumnExpression52.Table = Table3
        Column46.Expression = ColumnExpression52
        ColumnExpression53.ColumnName = "MediaDate"
        ColumnExpression53.Table = Table3
        Column47.Expression = ColumnExpression53
        ColumnExpression54.ColumnName = "MediaSize"
        ColumnExpression54.Table = Table3
        Column48.Expression = ColumnExpression54
        ColumnExpression55.ColumnName = "Poster"
        ColumnExpression55.Table = Table3
        Column49.Expression = ColumnExpression55
        ColumnExpression56.ColumnName = "PosterSize"
        ColumnExpression56.Table = Table3
        Column50.Expression = ColumnExpression56
        ColumnExpression57.ColumnName = "Fanart"
        ColumnExpression57.Table = Table3
        Column51.Expression = ColumnExpression57
        ColumnExpression58.ColumnName = "FanartSize"
        ColumnExpression58.Table = Table3
        Column52.Expression = ColumnExpression58
        SelectQuery3.Columns.Add(Column34)
        SelectQuery3.Columns.Add(Column35)
        SelectQuery3.Columns.Add(Column36)
        SelectQuery3.Columns.Add(Column37)
        SelectQuery3.Columns.Add(Column38)
        SelectQuery3.Columns.Add(Column39)
        SelectQuery3.Columns.Add(Column40)
        SelectQuery3.Columns.Add(Column41)
        SelectQuery3.Columns.Add(Column42)
        SelectQuery3.Columns.Add(Column43)
        SelectQuery3.Columns.Add(Column44)
        SelectQuery3.Columns.Add(Column45)
        SelectQuery3.Columns.Add(Column46)
        SelectQuery3.Columns.Add(Column47)
        SelectQuery3.Columns.Add(Column48)
        SelectQuery3.Columns.Add(Column49)
        SelectQuery3.Columns.Add(Column50)
        SelectQuery3.Columns.Add(Column51)
        SelectQuery3.Columns.Add(Column52)
        SelectQuery3.Name = "Movies"
        ColumnExpression59.ColumnName = "MovieName"
        ColumnExpression59.Table = Table3
        Sorting7.Expression = ColumnExpression59
        ColumnExpression60.ColumnName = "Year"
        ColumnExpression60.Table = Table3
        Sorting8.Expression = ColumnExpression60
        SelectQuery3.Sorting.Add(Sorting7)
        SelectQuery3.Sorting.Add(Sorting8)
        SelectQuery3.Tables.Add(Table3)
        Me.SqlDataSourceMovies.Queries.AddRange(New DevExpress.DataAccess.Sql.SqlQuery() {SelectQuery3})
        Me.SqlDataSourceMovies.ResultSchemaSerializable = resources.GetString("SqlDataSourceMovies.ResultSchemaSerializable")
        '
        'SqlDataSourceTVSeries
        '
        Me.SqlDataSourceTVSeries.Name = "SqlDataSourceTVSeries"
        ColumnExpression61.ColumnName = "TVSeriesName"
        Table4.MetaSerializable = "<Meta X=""30"" Y=""30"" Width=""125"" Height=""403"" />"
        Table4.Name = "TVSeriesList"
        ColumnExpression61.Table = Table4
        Column53.Expression = ColumnExpression61
        ColumnExpression62.ColumnName = "Episodes"
        ColumnExpression62.Table = Table4
        Column54.Expression = ColumnExpression62
        ColumnExpression63.ColumnName = "EpisodesAsText"
        ColumnExpression63.Table = Table4
        Column55.Expression = ColumnExpression63
        ColumnExpression64.ColumnName = "Media"
        ColumnExpression64.Table = Table4
        Column56.Expression = ColumnExpression64
        ColumnExpression65.ColumnName = "Video"
        ColumnExpression65.Table = Table4
        Column57.Expression = ColumnExpression65
        ColumnExpression66.ColumnName = "Audio"
        ColumnExpression66.Table = Table4
        Column58.Expression = ColumnExpression66
        ColumnExpression67.ColumnName = "Folder"
        ColumnExpression67.Table = Table4
        Column59.Expression = ColumnExpression67
        ColumnExpression68.ColumnName = "Source"
        ColumnExpression68.Table = Table4
        Column60.Expression = ColumnExpression68
        ColumnExpression69.ColumnName = "MediaDate"
        ColumnExpression69.Table = Table4
        Column61.Expression = ColumnExpression69
        ColumnExpression70.ColumnName = "MediaSize"
        ColumnExpression70.Table = Table4
        Column62.Expression = ColumnExpression70
        ColumnExpression71.ColumnName = "Poster"
        ColumnExpression71.Table = Table4
        Column63.Expression = ColumnExpression71
        ColumnExpression72.ColumnName = "PosterSize"
        ColumnExpression72.Table = Table4
        Column64.Expression = ColumnExpression72
        ColumnExpression73.ColumnName = "Fanart"
        ColumnExpression73.Table = Table4
        Column65.Expression = ColumnExpression73
        ColumnExpression74.ColumnName = "FanartSize"
        ColumnExpression74.Table = Table4
        Column66.Expression = ColumnExpression74
        SelectQuery4.Columns.Add(Column53)
        SelectQuery4.Columns.Add(Column54)
        SelectQuery4.Columns.Add(Column55)
        SelectQuery4.Columns.Add(Column56)
        SelectQuery4.Columns.Add(Column57)
        SelectQuery4.Columns.Add(Column58)
        SelectQuery4.Columns.Add(Column59)
        SelectQuery4.Columns.Add(Column60)
        SelectQuery4.Columns.Add(Column61)
        SelectQuery4.Columns.Add(Column62)
        SelectQuery4.Columns.Add(Column63)
        SelectQuery4.Columns.Add(Column64)
        SelectQuery4.Columns.Add(Column65)
        SelectQuery4.Columns.Add(Column66)
        SelectQuery4.Name = "TVSeriesList"
        ColumnExpression75.ColumnName = "TVSeriesName"
        ColumnExpression75.Table = Table4
        Sorting9.Expression = ColumnExpression75
        SelectQuery4.Sorting.Add(Sorting9)
        SelectQuery4.Tables.Add(Table4)
        Me.SqlDataSourceTVSeries.Queries.AddRange(New DevExpress.DataAccess.Sql.SqlQuery() {SelectQuery4})
        Me.SqlDataSourceTVSeries.ResultSchemaSerializable = resources.GetString("SqlDataSourceTVSeries.ResultSchemaSerializable")
        '
        'btnUpdateMKVStats
        '
        Me.btnUpdateMKVStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateMKVStats.Location = New System.Drawing.Point(974, 698)
        Me.btnUpdateMKVStats.Name = "btnUpdateMKVStats"
        Me.btnUpdateMKVStats.Size = New System.Drawing.Size(95, 24)
        Me.btnUpdateMKVStats.TabIndex = 93
        Me.btnUpdateMKVStats.Text = "Update MKV Stats"
        Me.btnUpdateMKVStats.Visible = False
        '
        'frmFileManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1172, 728)
        Me.Controls.Add(Me.btnUpdateMKVStats)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.chkShowAllGridGroups)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.chkOnlyForFirstFileInFolder)
        Me.Controls.Add(Me.btnRenameFolders)
        Me.Controls.Add(Me.chkAddFolderFiles)
        Me.Controls.Add(Me.chkShowSearchBox)
        Me.Controls.Add(Me.btnExportToPDF)
        Me.Controls.Add(Me.chkHideColumns)
        Me.Controls.Add(Me.btnExportToExcel)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chkGetCodecInfo)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblSourceType)
        Me.Controls.Add(Me.cboSetSourceType)
        Me.Controls.Add(Me.chkShowAlreadyInDestination)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.btnExportCSV)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.DoubleBuffered = True
        Me.IconOptions.Icon = CType(resources.GetObject("frmFileManager.IconOptions.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(828, 136)
        Me.Name = "frmFileManager"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Media File List"
        CType(Me.txtDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowAlreadyInDestination.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSetSourceType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.MarqueeProgressBarControl1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkGetCodecInfo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkHideColumns.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowSearchBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAddFolderFiles.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkOnlyForFirstFileInFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkShowAllGridGroups.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
