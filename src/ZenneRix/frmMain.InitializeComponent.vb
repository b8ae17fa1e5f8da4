Imports System.IO
Imports System.Drawing.Printing
Imports System.Threading
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions.Regex
Imports FirebirdSql.Data.Firebird
Imports System.ServiceProcess
Imports ZenneRix.Melranex
Imports ZenneRix.DSSecurity
Imports ZenneRix.Cabinets
Imports ZenneRix.Connections


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.BarMain = New DevExpress.XtraBars.BarManager()
        Me.BarMenu = New DevExpress.XtraBars.Bar()
        Me.mmFile = New DevExpress.XtraBars.BarSubItem()
        Me.miOpenInNewTab = New DevExpress.XtraBars.BarButtonItem()
        Me.miNewCabFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckInFile = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckOutFile = New DevExpress.XtraBars.BarButtonItem()
        Me.miUndocheckOut = New DevExpress.XtraBars.BarButtonItem()
        Me.miImportDoc = New DevExpress.XtraBars.BarButtonItem()
        Me.miScanDocs = New DevExpress.XtraBars.BarButtonItem()
        Me.miBurnCDDVD = New DevExpress.XtraBars.BarButtonItem()
        Me.miSendTo = New DevExpress.XtraBars.BarSubItem()
        Me.miAttachment = New DevExpress.XtraBars.BarButtonItem()
        Me.miSenttoFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.miArchive = New DevExpress.XtraBars.BarSubItem()
        Me.miArchiveCDDVD = New DevExpress.XtraBars.BarButtonItem()
        Me.miArciveHarddrive = New DevExpress.XtraBars.BarButtonItem()
        Me.miBakupRestore = New DevExpress.XtraBars.BarButtonItem()
        Me.btnReports = New DevExpress.XtraBars.BarButtonItem()
        Me.miCloseTab = New DevExpress.XtraBars.BarButtonItem()
        Me.miExitApp = New DevExpress.XtraBars.BarButtonItem()
        Me.mmEdit = New DevExpress.XtraBars.BarSubItem()
        Me.miCut = New DevExpress.XtraBars.BarButtonItem()
        Me.miCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.miPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.miDeletefile = New DevExpress.XtraBars.BarButtonItem()
        Me.miRename = New DevExpress.XtraBars.BarButtonItem()
        Me.miSelectAll = New DevExpress.XtraBars.BarButtonItem()
        Me.btnProfile = New DevExpress.XtraBars.BarButtonItem()
        Me.mmView = New DevExpress.XtraBars.BarSubItem()
        Me.miStatusbar = New DevExpress.XtraBars.BarCheckItem()
        Me.miToolbar = New DevExpress.XtraBars.BarCheckItem()
        Me.btnProfilePanel = New DevExpress.XtraBars.BarCheckItem()
        Me.btnPrevImg = New DevExpress.XtraBars.BarCheckItem()
        Me.miArrangeIcon = New DevExpress.XtraBars.BarSubItem()
        Me.miByname = New DevExpress.XtraBars.BarButtonItem()
        Me.miBySize = New DevExpress.XtraBars.BarButtonItem()
        Me.miByDate = New DevExpress.XtraBars.BarButtonItem()
        Me.miSkin = New DevExpress.XtraBars.BarSubItem()
        Me.chkCaramel = New DevExpress.XtraBars.BarCheckItem()
        Me.chkMoneyTwins = New DevExpress.XtraBars.BarCheckItem()
        Me.chkLilian = New DevExpress.XtraBars.BarCheckItem()
        Me.chkAsphalt = New DevExpress.XtraBars.BarCheckItem()
        Me.chkiMaginary = New DevExpress.XtraBars.BarCheckItem()
        Me.chkCoffee = New DevExpress.XtraBars.BarCheckItem()
        Me.chkLiquidSky = New DevExpress.XtraBars.BarCheckItem()
        Me.chkLondonLiqSky = New DevExpress.XtraBars.BarCheckItem()
        Me.chkGlassOceans = New DevExpress.XtraBars.BarCheckItem()
        Me.chkStardust = New DevExpress.XtraBars.BarCheckItem()
        Me.miRecycle_Bin = New DevExpress.XtraBars.BarButtonItem()
        Me.miVersionHistory = New DevExpress.XtraBars.BarButtonItem()
        Me.miCustomField = New DevExpress.XtraBars.BarButtonItem()
        Me.miRefresh = New DevExpress.XtraBars.BarButtonItem()
        Me.mmTools = New DevExpress.XtraBars.BarSubItem()
        Me.miAuditTrail = New DevExpress.XtraBars.BarButtonItem()
        Me.mitask = New DevExpress.XtraBars.BarButtonItem()
        Me.imSearch = New DevExpress.XtraBars.BarButtonItem()
        Me.miRepMan = New DevExpress.XtraBars.BarButtonItem()
        Me.miRepository = New DevExpress.XtraBars.BarSubItem()
        Me.miRepDesc = New DevExpress.XtraBars.BarButtonItem()
        Me.miPreferences = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubHelp = New DevExpress.XtraBars.BarSubItem()
        Me.miHelp = New DevExpress.XtraBars.BarButtonItem()
        Me.miMelranexonWeb = New DevExpress.XtraBars.BarButtonItem()
        Me.miActivateMelranex = New DevExpress.XtraBars.BarButtonItem()
        Me.miSuggetion = New DevExpress.XtraBars.BarButtonItem()
        Me.miReportBug = New DevExpress.XtraBars.BarButtonItem()
        Me.miAbout = New DevExpress.XtraBars.BarButtonItem()
        Me.BarStatusbar = New DevExpress.XtraBars.Bar()
        Me.barTrialInfo = New DevExpress.XtraBars.BarStaticItem()
        Me.btnActivateNow = New DevExpress.XtraBars.BarButtonItem()
        Me.btnObject = New DevExpress.XtraBars.BarButtonItem()
        Me.tlbMain = New DevExpress.XtraBars.Bar()
        Me.btnNewTask = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnEditTask = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnDeleteTask = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnPriority = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnMarkDone = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnFileTask = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnNew = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnAddDocs = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnScanner = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnCut = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnCopy = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnPaste = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnDelete = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnRecyclebin = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnSS = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnSearch = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnTask = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnExplorer = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.btnThumbnail = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.detDocManager = New DevExpress.XtraBars.Docking.DockManager()
        Me.docPnlDet = New DevExpress.XtraBars.Docking.DockPanel()
        Me.DockPanel1_Container = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.gdProf1 = New DevExpress.XtraGrid.GridControl()
        Me.gvProf1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.lblAcc = New System.Windows.Forms.Label()
        Me.lblOut = New System.Windows.Forms.Label()
        Me.lblVer = New System.Windows.Forms.Label()
        Me.lblOwn = New System.Windows.Forms.Label()
        Me.lblAccsed = New System.Windows.Forms.Label()
        Me.lblCout = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblOwner = New System.Windows.Forms.Label()
        Me.LblOtherInformation = New System.Windows.Forms.Label()
        Me.lblProf = New System.Windows.Forms.Label()
        Me.imlTaskActions = New System.Windows.Forms.ImageList(Me.components)
        Me.mmFileLogOut = New DevExpress.XtraBars.BarSubItem()
        Me.miNewCabinet = New DevExpress.XtraBars.BarButtonItem()
        Me.miNewFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.BarBtnDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.miTreelistDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.miGridviewDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.miPop_Delete = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_AddDocs = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupNewTab = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_popDelFileFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_popAddDocs = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnShowAudit = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_btnShowaudit = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupProfile = New DevExpress.XtraBars.BarButtonItem()
        Me.btnCabinet = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_btnShowVersion = New DevExpress.XtraBars.BarButtonItem()
        Me.BarMdiChildrenListDel = New DevExpress.XtraBars.BarMdiChildrenListItem()
        Me.BarMdiChildrenListEdit = New DevExpress.XtraBars.BarMdiChildrenListItem()
        Me.miPopupRefresh = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_btnCut = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_btnCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_btnPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_popsendto = New DevExpress.XtraBars.BarSubItem()
        Me.mi_popEmailDlg = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_popFolderDlg = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_NewCabinet = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_NewCabFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_Scan = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_SendTo = New DevExpress.XtraBars.BarButtonItem()
        Me.BarbtnSendto = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.miPopup_SentTo = New DevExpress.XtraBars.BarSubItem()
        Me.miPopup_Email = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_SentToFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_Cut = New DevExpress.XtraBars.BarButtonItem()
        Me.miNewTask = New DevExpress.XtraBars.BarButtonItem()
        Me.miEditTask = New DevExpress.XtraBars.BarButtonItem()
        Me.miDeleteTask = New DevExpress.XtraBars.BarButtonItem()
        Me.miPriority = New DevExpress.XtraBars.BarButtonItem()
        Me.miMarkDone = New DevExpress.XtraBars.BarButtonItem()
        Me.miFileTask = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Cut = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Copy = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Paste = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Rename = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopup_Property = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_BurnCD = New DevExpress.XtraBars.BarButtonItem()
        Me.BarBtnSep = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_NewTab = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Open = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Cut = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Copy = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Paste = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Rename = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Property = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_SelectAll = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_PopCheckinOut = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Refresh = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_UndoCheckout = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_BurnCD = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_newFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGV_Scan = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGVB_NewCabinet = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubArrangeIcon = New DevExpress.XtraBars.BarSubItem()
        Me.im_Byname = New DevExpress.XtraBars.BarButtonItem()
        Me.im_BySize = New DevExpress.XtraBars.BarButtonItem()
        Me.im_ByDate = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubByName = New DevExpress.XtraBars.BarSubItem()
        Me.im_ByType = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGVB_Paste = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGVB_Refresh = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupGVB_Customise = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupGVB_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupGVB_CloseTab = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopupGVB_AddDocs = New DevExpress.XtraBars.BarButtonItem()
        Me.miPopupGVB_Scan = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_NewTab = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_Refresh = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_CloseAll = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_CloseTab = New DevExpress.XtraBars.BarButtonItem()
        Me.mi_popCheckin = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem6 = New DevExpress.XtraBars.BarSubItem()
        Me.miByType = New DevExpress.XtraBars.BarButtonItem()
        Me.miSecurity = New DevExpress.XtraBars.BarButtonItem()
        Me.miProfile = New DevExpress.XtraBars.BarButtonItem()
        Me.miPrint = New DevExpress.XtraBars.BarButtonItem()
        Me.miOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckOut = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckIn = New DevExpress.XtraBars.BarButtonItem()
        Me.miRequestCheckIn = New DevExpress.XtraBars.BarButtonItem()
        Me.BtnLogOut = New DevExpress.XtraBars.BarButtonItem()
        Me.BarEditItem3 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.barbtnSep1 = New DevExpress.XtraBars.BarButtonItem()
        Me.Barbtnstatic = New DevExpress.XtraBars.BarStaticItem()
        Me.BarEditItem4 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.miOpen_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miDelete_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miProperty_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckout_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miCheckin_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miSendto_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miSubSendto_Search = New DevExpress.XtraBars.BarSubItem()
        Me.miEmail_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miFolder_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miBurn_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miUndoCheckout_Search = New DevExpress.XtraBars.BarButtonItem()
        Me.miLocComp = New DevExpress.XtraBars.BarCheckItem()
        Me.misvNew = New DevExpress.XtraBars.BarButtonItem()
        Me.misvEdit = New DevExpress.XtraBars.BarButtonItem()
        Me.misvDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.misvRefresh = New DevExpress.XtraBars.BarButtonItem()
        Me.misvPrintAll = New DevExpress.XtraBars.BarButtonItem()
        Me.miscSinglePrint = New DevExpress.XtraBars.BarButtonItem()
        Me.misvPrint = New DevExpress.XtraBars.BarSubItem()
        Me.misvprint1 = New DevExpress.XtraBars.BarButtonItem()
        Me.misvprintall1 = New DevExpress.XtraBars.BarButtonItem()
        Me.misvOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.misvgdOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.misvgdNew = New DevExpress.XtraBars.BarButtonItem()
        Me.misvgdEdit = New DevExpress.XtraBars.BarButtonItem()
        Me.misvgdDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.misvgdRefresh = New DevExpress.XtraBars.BarButtonItem()
        Me.miOpenSystemTray = New DevExpress.XtraBars.BarButtonItem()
        Me.miOption = New DevExpress.XtraBars.BarButtonItem()
        Me.miDesktopTask = New DevExpress.XtraBars.BarButtonItem()
        Me.miMelranexHelp = New DevExpress.XtraBars.BarButtonItem()
        Me.miMelranexAbout = New DevExpress.XtraBars.BarButtonItem()
        Me.miCloseSystemTray = New DevExpress.XtraBars.BarButtonItem()
        Me.miSearch = New DevExpress.XtraBars.BarButtonItem()
        Me.BarbutSep2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubPreviewImage = New DevExpress.XtraBars.BarSubItem()
        Me.miCheckupdate = New DevExpress.XtraBars.BarButtonItem()
        Me.btnOpenwith = New DevExpress.XtraBars.BarButtonItem()
        Me.misvCloseSV = New DevExpress.XtraBars.BarButtonItem()
        Me.BarEditActive = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.BarEditItem6 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemTextEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.BarEditItem7 = New DevExpress.XtraBars.BarEditItem()
        Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.BarLinkContainerItem1 = New DevExpress.XtraBars.BarLinkContainerItem()
        Me.miArchive1 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnAddpages = New DevExpress.XtraBars.BarButtonItem()
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu()
        Me.PopupMenu2 = New DevExpress.XtraBars.PopupMenu()
        Me.pnlMain = New DevExpress.XtraEditors.PanelControl()
        Me.tabcMain = New DevExpress.XtraTab.XtraTabControl()
        Me.SplitterControl2 = New DevExpress.XtraEditors.SplitterControl()
        Me.SplitterControl1 = New DevExpress.XtraEditors.SplitterControl()
        Me.pnlTree = New DevExpress.XtraEditors.PanelControl()
        Me.gbxSearch = New DevExpress.XtraEditors.GroupControl()
        Me.btnSaveSearch = New DevExpress.XtraEditors.SimpleButton()
        Me.pbxSearch = New System.Windows.Forms.PictureBox()
        Me.tbxSaveSearch = New DevExpress.XtraEditors.TextEdit()
        Me.lblSaveSearch = New System.Windows.Forms.Label()
        Me.btnstopSearch = New DevExpress.XtraEditors.SimpleButton()
        Me.trvExplorer = New DevExpress.XtraTreeList.TreeList()
        Me.trvColName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.trvColPath = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.trvSearch = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.imgFolder = New System.Windows.Forms.ImageList(Me.components)
        Me.trvTask = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GrpProfile = New DevExpress.XtraEditors.GroupControl()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.Lblx1 = New System.Windows.Forms.Label()
        Me.gdProf = New DevExpress.XtraGrid.GridControl()
        Me.gvProf = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.memoProfile = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.GrpFill = New DevExpress.XtraEditors.GroupControl()
        Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl()
        Me.cmdOPenFile = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlPrevNext = New System.Windows.Forms.Panel()
        Me.cmdPrevPg = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdNextPg = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picPrev = New DevExpress.XtraEditors.PictureEdit()
        Me.PopupTreeList = New DevExpress.XtraBars.PopupMenu()
        Me.PopupSystemTray = New DevExpress.XtraBars.PopupMenu()
        Me.PopupGridFileFolder = New DevExpress.XtraBars.PopupMenu()
        Me.look_feel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.imlTaskAttributes = New System.Windows.Forms.ImageList(Me.components)
        Me.popupTask = New DevExpress.XtraBars.PopupMenu()
        Me.PopupGridBlankArea = New DevExpress.XtraBars.PopupMenu()
        Me.PopupTabPage = New DevExpress.XtraBars.PopupMenu()
        Me.tmrReminder = New System.Windows.Forms.Timer(Me.components)
        Me.tmrCheckNewTasks = New System.Windows.Forms.Timer(Me.components)
        Me.popupDocuments = New DevExpress.XtraBars.PopupMenu()
        Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
        Me.imgUpdoico = New System.Windows.Forms.ImageList(Me.components)
        Me.PopupSearch = New DevExpress.XtraBars.PopupMenu()
        Me.SvPopTree = New DevExpress.XtraBars.PopupMenu()
        Me.imgSafeVault = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrCursorTrack = New System.Windows.Forms.Timer(Me.components)
        Me.popupPrint = New DevExpress.XtraBars.PopupMenu()
        Me.svPopupGrid = New DevExpress.XtraBars.PopupMenu()
        Me.BarbtnPrint = New DevExpress.XtraBars.BarButtonItem()
        Me.imglstThumbnail = New DevExpress.Utils.ImageCollection(Me.components)
        Me.AxMAPISession1 = New AxMSMAPI.AxMAPISession()
        Me.AxMAPIMessages1 = New AxMSMAPI.AxMAPIMessages()
        CType(Me.BarMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.detDocManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.docPnlDet.SuspendLayout()
        Me.DockPanel1_Container.SuspendLayout()
        CType(Me.gdProf1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvProf1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.tabcMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTree.SuspendLayout()
        CType(Me.gbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSearch.SuspendLayout()
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbxSaveSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvExplorer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvTask, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpProfile.SuspendLayout()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.gdProf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvProf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.memoProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.GrpFill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpFill.SuspendLayout()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl4.SuspendLayout()
        Me.pnlPrevNext.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.picPrev.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupSystemTray, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupGridFileFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupTask, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupGridBlankArea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupTabPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SvPopTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.svPopupGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imglstThumbnail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxMAPISession1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxMAPIMessages1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarMain
        '
        Me.BarMain.AllowCustomization = False
        Me.BarMain.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.BarMenu, Me.BarStatusbar, Me.tlbMain})
        Me.BarMain.DockControls.Add(Me.barDockControlTop)
        Me.BarMain.DockControls.Add(Me.barDockControlBottom)
        Me.BarMain.DockControls.Add(Me.barDockControlLeft)
        Me.BarMain.DockControls.Add(Me.barDockControlRight)
        Me.BarMain.DockManager = Me.detDocManager
        Me.BarMain.Form = Me
        Me.BarMain.Images = Me.imlTaskActions
        Me.BarMain.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.mmFileLogOut, Me.miNewCabinet, Me.miNewFolder, Me.BarBtnDelete, Me.miTreelistDelete, Me.miGridviewDelete, Me.miPop_Delete, Me.miPopup_AddDocs, Me.miPopupNewTab, Me.mi_popDelFileFolder, Me.mi_popAddDocs, Me.bbtnShowAudit, Me.mi_btnShowaudit, Me.miPopupProfile, Me.btnCabinet, Me.mi_btnShowVersion, Me.BarMdiChildrenListDel, Me.BarMdiChildrenListEdit, Me.miPopupRefresh, Me.mi_btnCut, Me.mi_btnCopy, Me.mi_btnPaste, Me.mi_popsendto, Me.mi_popFolderDlg, Me.mi_popEmailDlg, Me.miPopup_NewCabinet, Me.miPopup_NewCabFolder, Me.miPopup_Scan, Me.miPopup_SendTo, Me.BarbtnSendto, Me.miPopup_SentTo, Me.miPopup_Email, Me.miPopup_SentToFolder, Me.miPopup_Cut, Me.miNewTask, Me.miEditTask, Me.miDeleteTask, Me.miPriority, Me.miMarkDone, Me.miFileTask, Me.imPopup_Cut, Me.imPopup_Copy, Me.imPopup_Paste, Me.imPopup_Rename, Me.miPopup_Property, Me.imPopup_BurnCD, Me.BarBtnSep, Me.imPopupGV_NewTab, Me.imPopupGV_Open, Me.imPopupGV_Cut, Me.imPopupGV_Copy, Me.imPopupGV_Paste, Me.imPopupGV_Rename, Me.imPopupGV_Search, Me.imPopupGV_Property, Me.imPopupGV_SelectAll, Me.mi_PopCheckinOut, Me.imPopupGV_Refresh, Me.imPopupGV_UndoCheckout, Me.imPopupGV_BurnCD, Me.imPopupGV_newFolder, Me.imPopupGV_Scan, Me.imPopupGVB_NewCabinet, Me.BarSubArrangeIcon, Me.BarSubByName, Me.im_Byname, Me.im_ByType, Me.im_BySize, Me.im_ByDate, Me.imPopupGVB_Paste, Me.imPopupGVB_Refresh, Me.miPopupGVB_Customise, Me.miPopupGVB_Search, Me.miPopupGVB_CloseTab, Me.imPopupGVB_AddDocs, Me.miPopupGVB_Scan, Me.mi_NewTab, Me.mi_Refresh, Me.mi_CloseAll, Me.mi_CloseTab, Me.mi_popCheckin, Me.mmFile, Me.mmEdit, Me.mmView, Me.BarSubHelp, Me.BarSubItem6, Me.miHelp, Me.miSuggetion, Me.miAbout, Me.miStatusbar, Me.miToolbar, Me.miArrangeIcon, Me.miByname, Me.miByType, Me.miBySize, Me.miByDate, Me.miRefresh, Me.miAuditTrail, Me.miRecycle_Bin, Me.miCustomField, Me.miVersionHistory, Me.miCut, Me.miCopy, Me.miPaste, Me.miDeletefile, Me.miRename, Me.miPreferences, Me.miSelectAll, Me.miSecurity, Me.miProfile, Me.miOpenInNewTab, Me.miNewCabFolder, Me.miImportDoc, Me.miScanDocs, Me.miSendTo, Me.miAttachment, Me.miSenttoFolder, Me.miCloseTab, Me.miPrint, Me.miBurnCDDVD, Me.miExitApp, Me.miCheckInFile, Me.miUndocheckOut, Me.miOpen, Me.miCheckOut, Me.miCheckIn, Me.miRequestCheckIn, Me.BtnLogOut, Me.BarEditItem3, Me.barbtnSep1, Me.Barbtnstatic, Me.BarEditItem4, Me.mmTools, Me.miSkin, Me.chkCaramel, Me.chkAsphalt, Me.chkLiquidSky, Me.chkCoffee, Me.chkStardust, Me.chkGlassOceans, Me.miCheckOutFile, Me.miOpen_Search, Me.miDelete_Search, Me.miProperty_Search, Me.miCheckout_Search, Me.miCheckin_Search, Me.miSendto_Search, Me.miSubSendto_Search, Me.miEmail_Search, Me.miFolder_Search, Me.miBurn_Search, Me.miUndoCheckout_Search, Me.miLocComp, Me.misvNew, Me.misvEdit, Me.misvDelete, Me.misvRefresh, Me.misvPrintAll, Me.miscSinglePrint, Me.misvPrint, Me.misvprint1, Me.misvprintall1, Me.misvOpen, Me.misvgdOpen, Me.misvgdNew, Me.misvgdEdit, Me.misvgdDelete, Me.misvgdRefresh, Me.miOpenSystemTray, Me.miOption, Me.miDesktopTask, Me.miMelranexHelp, Me.miMelranexAbout, Me.miCloseSystemTray, Me.miSearch, Me.BarbutSep2, Me.btnProfile, Me.btnReports, Me.BarSubPreviewImage, Me.btnPrevImg, Me.btnProfilePanel, Me.miBakupRestore, Me.miCheckupdate, Me.miReportBug, Me.btnNewTask, Me.btnEditTask, Me.btnDeleteTask, Me.btnPriority, Me.btnMarkDone, Me.btnFileTask, Me.btnNew, Me.btnAddDocs, Me.btnScanner, Me.btnCut, Me.btnCopy, Me.btnPaste, Me.btnDelete, Me.btnRecyclebin, Me.btnTask, Me.btnSearch, Me.btnSS, Me.btnOpenwith, Me.mitask, Me.imSearch, Me.miMelranexonWeb, Me.misvCloseSV, Me.barTrialInfo, Me.btnExplorer, Me.miActivateMelranex, Me.BarEditActive, Me.BarEditItem6, Me.BarEditItem7, Me.BarLinkContainerItem1, Me.btnActivateNow, Me.miArchive1, Me.miArchive, Me.miArchiveCDDVD, Me.miArciveHarddrive, Me.miRepository, Me.miRepDesc, Me.miRepMan, Me.btnThumbnail, Me.btnAddpages, Me.chkMoneyTwins, Me.chkLilian, Me.chkiMaginary, Me.chkLondonLiqSky, Me.btnObject})
        Me.BarMain.MainMenu = Me.BarMenu
        Me.BarMain.MaxItemId = 340
        Me.BarMain.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemTextEdit4, Me.RepositoryItemTextEdit5, Me.RepositoryItemHyperLinkEdit1})
        Me.BarMain.StatusBar = Me.BarStatusbar
        '
        'BarMenu
        '
        Me.BarMenu.BarItemHorzIndent = 5
        Me.BarMenu.BarName = "Menu Bar"
        Me.BarMenu.DockCol = 0
        Me.BarMenu.DockRow = 0
        Me.BarMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.BarMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mmFile), New DevExpress.XtraBars.LinkPersistInfo(Me.mmEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.mmView), New DevExpress.XtraBars.LinkPersistInfo(Me.mmTools), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubHelp)})
        Me.BarMenu.OptionsBar.AllowQuickCustomization = False
        Me.BarMenu.OptionsBar.DrawDragBorder = False
        Me.BarMenu.OptionsBar.MultiLine = True
        Me.BarMenu.OptionsBar.UseWholeRow = True
        Me.BarMenu.Text = "Menu bar"
        '
        'mmFile
        '
        Me.mmFile.Caption = "&File"
        Me.mmFile.Id = 140
        Me.mmFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miOpenInNewTab), New DevExpress.XtraBars.LinkPersistInfo(Me.miNewCabFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckInFile, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckOutFile), New DevExpress.XtraBars.LinkPersistInfo(Me.miUndocheckOut), New DevExpress.XtraBars.LinkPersistInfo(Me.miImportDoc, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miScanDocs), New DevExpress.XtraBars.LinkPersistInfo(Me.miBurnCDDVD, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miSendTo), New DevExpress.XtraBars.LinkPersistInfo(Me.miArchive), New DevExpress.XtraBars.LinkPersistInfo(Me.miBakupRestore), New DevExpress.XtraBars.LinkPersistInfo(Me.btnReports), New DevExpress.XtraBars.LinkPersistInfo(Me.miCloseTab, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miExitApp)})
        Me.mmFile.Name = "mmFile"
        '
        'miOpenInNewTab
        '
        Me.miOpenInNewTab.Caption = "Open in &New Tab"
        Me.miOpenInNewTab.Id = 174
        Me.miOpenInNewTab.Name = "miOpenInNewTab"
        '
        'miNewCabFolder
        '
        Me.miNewCabFolder.Caption = "New Cabinet/&Folder"
        Me.miNewCabFolder.Id = 175
        Me.miNewCabFolder.Name = "miNewCabFolder"
        '
        'miCheckInFile
        '
        Me.miCheckInFile.Caption = "Check I&n"
        Me.miCheckInFile.Id = 186
        Me.miCheckInFile.Name = "miCheckInFile"
        '
        'miCheckOutFile
        '
        Me.miCheckOutFile.Caption = "Chec&k Out"
        Me.miCheckOutFile.Id = 233
        Me.miCheckOutFile.Name = "miCheckOutFile"
        '
        'miUndocheckOut
        '
        Me.miUndocheckOut.Caption = "&Undo Check Out"
        Me.miUndocheckOut.Id = 187
        Me.miUndocheckOut.Name = "miUndocheckOut"
        '
        'miImportDoc
        '
        Me.miImportDoc.Caption = "&Import Docs"
        Me.miImportDoc.Id = 176
        Me.miImportDoc.Name = "miImportDoc"
        '
        'miScanDocs
        '
        Me.miScanDocs.Caption = "&Scan Docs"
        Me.miScanDocs.Id = 177
        Me.miScanDocs.Name = "miScanDocs"
        '
        'miBurnCDDVD
        '
        Me.miBurnCDDVD.Caption = "&Burn to CD/DVD"
        Me.miBurnCDDVD.Id = 184
        Me.miBurnCDDVD.Name = "miBurnCDDVD"
        Me.miBurnCDDVD.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'miSendTo
        '
        Me.miSendTo.Caption = "&Export To"
        Me.miSendTo.Id = 178
        Me.miSendTo.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miAttachment), New DevExpress.XtraBars.LinkPersistInfo(Me.miSenttoFolder)})
        Me.miSendTo.Name = "miSendTo"
        '
        'miAttachment
        '
        Me.miAttachment.Caption = "&Email As Attachment"
        Me.miAttachment.Id = 179
        Me.miAttachment.Name = "miAttachment"
        '
        'miSenttoFolder
        '
        Me.miSenttoFolder.Caption = "&Folder"
        Me.miSenttoFolder.Id = 180
        Me.miSenttoFolder.Name = "miSenttoFolder"
        '
        'miArchive
        '
        Me.miArchive.Caption = "&Archive Repository"
        Me.miArchive.Id = 326
        Me.miArchive.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miArchiveCDDVD), New DevExpress.XtraBars.LinkPersistInfo(Me.miArciveHarddrive)})
        Me.miArchive.Name = "miArchive"
        '
        'miArchiveCDDVD
        '
        Me.miArchiveCDDVD.Caption = "&To CD/DVD media"
        Me.miArchiveCDDVD.Id = 327
        Me.miArchiveCDDVD.Name = "miArchiveCDDVD"
        '
        'miArciveHarddrive
        '
        Me.miArciveHarddrive.Caption = "To other &locations"
        Me.miArciveHarddrive.Id = 328
        Me.miArciveHarddrive.Name = "miArciveHarddrive"
        '
        'miBakupRestore
        '
        Me.miBakupRestore.Caption = "Backup/&Restore"
        Me.miBakupRestore.Id = 294
        Me.miBakupRestore.Name = "miBakupRestore"
        '
        'btnReports
        '
        Me.btnReports.Caption = "&Print"
        Me.btnReports.Id = 290
        Me.btnReports.Name = "btnReports"
        '
        'miCloseTab
        '
        Me.miCloseTab.Caption = "&Close Tab"
        Me.miCloseTab.Id = 182
        Me.miCloseTab.Name = "miCloseTab"
        '
        'miExitApp
        '
        Me.miExitApp.Caption = "E&xit"
        Me.miExitApp.Id = 185
        Me.miExitApp.Name = "miExitApp"
        '
        'mmEdit
        '
        Me.mmEdit.Caption = "&Edit"
        Me.mmEdit.Id = 141
        Me.mmEdit.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miCut, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miCopy), New DevExpress.XtraBars.LinkPersistInfo(Me.miPaste), New DevExpress.XtraBars.LinkPersistInfo(Me.miDeletefile, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miRename), New DevExpress.XtraBars.LinkPersistInfo(Me.miSelectAll, True), New DevExpress.XtraBars.LinkPersistInfo(Me.btnProfile)})
        Me.mmEdit.Name = "mmEdit"
        '
        'miCut
        '
        Me.miCut.Caption = "Cu&t"
        Me.miCut.Id = 161
        Me.miCut.Name = "miCut"
        '
        'miCopy
        '
        Me.miCopy.Caption = "Cop&y"
        Me.miCopy.Id = 162
        Me.miCopy.Name = "miCopy"
        '
        'miPaste
        '
        Me.miPaste.Caption = "P&aste"
        Me.miPaste.Id = 163
        Me.miPaste.Name = "miPaste"
        '
        'miDeletefile
        '
        Me.miDeletefile.Caption = "&Delete"
        Me.miDeletefile.Id = 164
        Me.miDeletefile.Name = "miDeletefile"
        '
        'miRename
        '
        Me.miRename.Caption = "Re&name"
        Me.miRename.Id = 165
        Me.miRename.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.F2)
        Me.miRename.Name = "miRename"
        '
        'miSelectAll
        '
        Me.miSelectAll.Caption = "Select &All"
        Me.miSelectAll.Id = 170
        Me.miSelectAll.Name = "miSelectAll"
        Me.miSelectAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnProfile
        '
        Me.btnProfile.Caption = "&Properties"
        Me.btnProfile.Id = 287
        Me.btnProfile.Name = "btnProfile"
        '
        'mmView
        '
        Me.mmView.Caption = "&View"
        Me.mmView.Id = 142
        Me.mmView.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miStatusbar), New DevExpress.XtraBars.LinkPersistInfo(Me.miToolbar), New DevExpress.XtraBars.LinkPersistInfo(Me.btnProfilePanel), New DevExpress.XtraBars.LinkPersistInfo(Me.btnPrevImg), New DevExpress.XtraBars.LinkPersistInfo(Me.miArrangeIcon, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miSkin), New DevExpress.XtraBars.LinkPersistInfo(Me.miRecycle_Bin, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miVersionHistory), New DevExpress.XtraBars.LinkPersistInfo(Me.miCustomField), New DevExpress.XtraBars.LinkPersistInfo(Me.miRefresh, True)})
        Me.mmView.Name = "mmView"
        '
        'miStatusbar
        '
        Me.miStatusbar.Caption = "&Status Bar"
        Me.miStatusbar.Checked = True
        Me.miStatusbar.Id = 149
        Me.miStatusbar.Name = "miStatusbar"
        '
        'miToolbar
        '
        Me.miToolbar.Caption = "&Tool Bar"
        Me.miToolbar.Checked = True
        Me.miToolbar.Id = 150
        Me.miToolbar.Name = "miToolbar"
        '
        'btnProfilePanel
        '
        Me.btnProfilePanel.Caption = "&Profile Panel"
        Me.btnProfilePanel.Id = 293
        Me.btnProfilePanel.Name = "btnProfilePanel"
        '
        'btnPrevImg
        '
        Me.btnPrevImg.Caption = "I&mage Preview"
        Me.btnPrevImg.Id = 292
        Me.btnPrevImg.Name = "btnPrevImg"
        '
        'miArrangeIcon
        '
        Me.miArrangeIcon.Caption = "Arrange &Icons"
        Me.miArrangeIcon.Id = 151
        Me.miArrangeIcon.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miByname), New DevExpress.XtraBars.LinkPersistInfo(Me.miBySize), New DevExpress.XtraBars.LinkPersistInfo(Me.miByDate)})
        Me.miArrangeIcon.Name = "miArrangeIcon"
        '
        'miByname
        '
        Me.miByname.Caption = "by Name"
        Me.miByname.Id = 152
        Me.miByname.Name = "miByname"
        '
        'miBySize
        '
        Me.miBySize.Caption = "by Size"
        Me.miBySize.Id = 154
        Me.miBySize.Name = "miBySize"
        '
        'miByDate
        '
        Me.miByDate.Caption = "by Date"
        Me.miByDate.Id = 155
        Me.miByDate.Name = "miByDate"
        '
        'miSkin
        '
        Me.miSkin.Caption = "S&kins"
        Me.miSkin.Id = 223
        Me.miSkin.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.chkCaramel), New DevExpress.XtraBars.LinkPersistInfo(Me.chkMoneyTwins), New DevExpress.XtraBars.LinkPersistInfo(Me.chkLilian), New DevExpress.XtraBars.LinkPersistInfo(Me.chkAsphalt), New DevExpress.XtraBars.LinkPersistInfo(Me.chkiMaginary), New DevExpress.XtraBars.LinkPersistInfo(Me.chkCoffee), New DevExpress.XtraBars.LinkPersistInfo(Me.chkLiquidSky), New DevExpress.XtraBars.LinkPersistInfo(Me.chkLondonLiqSky), New DevExpress.XtraBars.LinkPersistInfo(Me.chkGlassOceans), New DevExpress.XtraBars.LinkPersistInfo(Me.chkStardust)})
        Me.miSkin.Name = "miSkin"
        '
        'chkCaramel
        '
        Me.chkCaramel.Caption = "Caramel"
        Me.chkCaramel.Checked = True
        Me.chkCaramel.Id = 225
        Me.chkCaramel.Name = "chkCaramel"
        Me.chkCaramel.Tag = "0"
        '
        'chkMoneyTwins
        '
        Me.chkMoneyTwins.Caption = "Money Twins"
        Me.chkMoneyTwins.Id = 335
        Me.chkMoneyTwins.Name = "chkMoneyTwins"
        Me.chkMoneyTwins.Tag = "1"
        '
        'chkLilian
        '
        Me.chkLilian.Caption = "Lilian"
        Me.chkLilian.Id = 336
        Me.chkLilian.Name = "chkLilian"
        Me.chkLilian.Tag = "2"
        '
        'chkAsphalt
        '
        Me.chkAsphalt.Caption = "The Asphalt World"
        Me.chkAsphalt.Id = 226
        Me.chkAsphalt.Name = "chkAsphalt"
        Me.chkAsphalt.Tag = "3"
        '
        'chkiMaginary
        '
        Me.chkiMaginary.Caption = "iMaginary"
        Me.chkiMaginary.Id = 337
        Me.chkiMaginary.Name = "chkiMaginary"
        Me.chkiMaginary.Tag = "4"
        '
        'chkCoffee
        '
        Me.chkCoffee.Caption = "Coffee"
        Me.chkCoffee.Id = 228
        Me.chkCoffee.Name = "chkCoffee"
        Me.chkCoffee.Tag = "5"
        '
        'chkLiquidSky
        '
        Me.chkLiquidSky.Caption = "Liquid Sky"
        Me.chkLiquidSky.Id = 227
        Me.chkLiquidSky.Name = "chkLiquidSky"
        Me.chkLiquidSky.Tag = "6"
        '
        'chkLondonLiqSky
        '
        Me.chkLondonLiqSky.Caption = "LondonLiqSky"
        Me.chkLondonLiqSky.Id = 338
        Me.chkLondonLiqSky.Name = "chkLondonLiqSky"
        Me.chkLondonLiqSky.Tag = "7"
        '
        'chkGlassOceans
        '
        Me.chkGlassOceans.Caption = "Glass Oceans"
        Me.chkGlassOceans.Id = 231
        Me.chkGlassOceans.Name = "chkGlassOceans"
        Me.chkGlassOceans.Tag = "8"
        '
        'chkStardust
        '
        Me.chkStardust.Caption = "Stardust"
        Me.chkStardust.Id = 230
        Me.chkStardust.Name = "chkStardust"
        Me.chkStardust.Tag = "9"
        '
        'miRecycle_Bin
        '
        Me.miRecycle_Bin.Caption = "Recycle &Bin"
        Me.miRecycle_Bin.Id = 158
        Me.miRecycle_Bin.Name = "miRecycle_Bin"
        '
        'miVersionHistory
        '
        Me.miVersionHistory.Caption = "Version &History"
        Me.miVersionHistory.Id = 160
        Me.miVersionHistory.Name = "miVersionHistory"
        '
        'miCustomField
        '
        Me.miCustomField.Caption = "&Customize Fields"
        Me.miCustomField.Id = 159
        Me.miCustomField.Name = "miCustomField"
        '
        'miRefresh
        '
        Me.miRefresh.Caption = "&Refresh"
        Me.miRefresh.Id = 156
        Me.miRefresh.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.F5)
        Me.miRefresh.Name = "miRefresh"
        '
        'mmTools
        '
        Me.mmTools.Caption = "&Tools"
        Me.mmTools.Id = 221
        Me.mmTools.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miAuditTrail), New DevExpress.XtraBars.LinkPersistInfo(Me.mitask, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imSearch), New DevExpress.XtraBars.LinkPersistInfo(Me.miRepMan, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miRepository), New DevExpress.XtraBars.LinkPersistInfo(Me.miPreferences, True)})
        Me.mmTools.Name = "mmTools"
        '
        'miAuditTrail
        '
        Me.miAuditTrail.Caption = "&Query Audit Trail"
        Me.miAuditTrail.Id = 157
        Me.miAuditTrail.Name = "miAuditTrail"
        '
        'mitask
        '
        Me.mitask.Caption = "&Tasks"
        Me.mitask.Id = 306
        Me.mitask.Name = "mitask"
        '
        'imSearch
        '
        Me.imSearch.Caption = "Searc&h"
        Me.imSearch.Id = 307
        Me.imSearch.Name = "imSearch"
        '
        'miRepMan
        '
        Me.miRepMan.Caption = "&Repository Manager"
        Me.miRepMan.Id = 331
        Me.miRepMan.Name = "miRepMan"
        '
        'miRepository
        '
        Me.miRepository.Caption = "&Change Repository"
        Me.miRepository.Id = 329
        Me.miRepository.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miRepDesc)})
        Me.miRepository.Name = "miRepository"
        '
        'miRepDesc
        '
        Me.miRepDesc.Caption = "Repository"
        Me.miRepDesc.Id = 330
        Me.miRepDesc.Name = "miRepDesc"
        '
        'miPreferences
        '
        Me.miPreferences.Caption = "&Options"
        Me.miPreferences.Id = 169
        Me.miPreferences.Name = "miPreferences"
        '
        'BarSubHelp
        '
        Me.BarSubHelp.Caption = "&Help"
        Me.BarSubHelp.Id = 143
        Me.BarSubHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miHelp), New DevExpress.XtraBars.LinkPersistInfo(Me.miMelranexonWeb, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miActivateMelranex), New DevExpress.XtraBars.LinkPersistInfo(Me.miSuggetion), New DevExpress.XtraBars.LinkPersistInfo(Me.miReportBug), New DevExpress.XtraBars.LinkPersistInfo(Me.miAbout, True)})
        Me.BarSubHelp.Name = "BarSubHelp"
        '
        'miHelp
        '
        Me.miHelp.Caption = "&Help"
        Me.miHelp.Id = 145
        Me.miHelp.ItemShortcut = New DevExpress.XtraBars.BarShortcut(System.Windows.Forms.Keys.F1)
        Me.miHelp.Name = "miHelp"
        '
        'miMelranexonWeb
        '
        Me.miMelranexonWeb.Caption = "&Melranex On The Web"
        Me.miMelranexonWeb.Id = 308
        Me.miMelranexonWeb.Name = "miMelranexonWeb"
        '
        'miActivateMelranex
        '
        Me.miActivateMelranex.Caption = "A&ctivate Melranex"
        Me.miActivateMelranex.Id = 313
        Me.miActivateMelranex.Name = "miActivateMelranex"
        '
        'miSuggetion
        '
        Me.miSuggetion.Caption = "&Give Feedback "
        Me.miSuggetion.Id = 146
        Me.miSuggetion.Name = "miSuggetion"
        '
        'miReportBug
        '
        Me.miReportBug.Caption = "&Report a Bug"
        Me.miReportBug.Id = 299
        Me.miReportBug.Name = "miReportBug"
        '
        'miAbout
        '
        Me.miAbout.Caption = "&About..."
        Me.miAbout.Id = 147
        Me.miAbout.Name = "miAbout"
        '
        'BarStatusbar
        '
        Me.BarStatusbar.BarName = "Status Bar"
        Me.BarStatusbar.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.BarStatusbar.DockCol = 0
        Me.BarStatusbar.DockRow = 0
        Me.BarStatusbar.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.BarStatusbar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barTrialInfo, True), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, Me.btnActivateNow, "Activate Now"), New DevExpress.XtraBars.LinkPersistInfo(Me.btnObject)})
        Me.BarStatusbar.OptionsBar.AllowQuickCustomization = False
        Me.BarStatusbar.OptionsBar.DrawDragBorder = False
        Me.BarStatusbar.OptionsBar.UseWholeRow = True
        Me.BarStatusbar.Text = "Status Bar"
        '
        'barTrialInfo
        '
        Me.barTrialInfo.Id = 311
        Me.barTrialInfo.Name = "barTrialInfo"
        Me.barTrialInfo.OwnFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.barTrialInfo.TextAlignment = System.Drawing.StringAlignment.Near
        Me.barTrialInfo.UseOwnFont = True
        Me.barTrialInfo.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnActivateNow
        '
        Me.btnActivateNow.Border = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.btnActivateNow.Caption = "Activate Now"
        Me.btnActivateNow.Id = 320
        Me.btnActivateNow.Name = "btnActivateNow"
        Me.btnActivateNow.OwnFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivateNow.UseOwnFont = True
        Me.btnActivateNow.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnObject
        '
        Me.btnObject.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default
        Me.btnObject.Id = 339
        Me.btnObject.Name = "btnObject"
        Me.btnObject.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'tlbMain
        '
        Me.tlbMain.BarItemHorzIndent = 7
        Me.tlbMain.BarName = "ToolBarMain"
        Me.tlbMain.DockCol = 0
        Me.tlbMain.DockRow = 1
        Me.tlbMain.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.tlbMain.FloatLocation = New System.Drawing.Point(27, 180)
        Me.tlbMain.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnNewTask, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnEditTask, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnDeleteTask, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnPriority, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnMarkDone, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnFileTask, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnNew, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnAddDocs, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnScanner, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnCut, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnCopy, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnPaste, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnDelete, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnRecyclebin, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnSS, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnSearch, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnTask, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnExplorer, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.btnThumbnail, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph)})
        Me.tlbMain.OptionsBar.DrawDragBorder = False
        Me.tlbMain.OptionsBar.UseWholeRow = True
        Me.tlbMain.Text = "Tool Bar"
        '
        'btnNewTask
        '
        Me.btnNewTask.Caption = "New"
        Me.btnNewTask.Glyph = CType(resources.GetObject("btnNewTask.Glyph"), System.Drawing.Image)
        Me.btnNewTask.Hint = "New Task"
        Me.btnNewTask.Id = 305
        Me.btnNewTask.MinSize = New System.Drawing.Size(50, 0)
        Me.btnNewTask.Name = "btnNewTask"
        Me.btnNewTask.Tag = "Task"
        Me.btnNewTask.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnEditTask
        '
        Me.btnEditTask.Caption = "Edit"
        Me.btnEditTask.Glyph = CType(resources.GetObject("btnEditTask.Glyph"), System.Drawing.Image)
        Me.btnEditTask.Hint = "Edit Task"
        Me.btnEditTask.Id = 306
        Me.btnEditTask.Name = "btnEditTask"
        Me.btnEditTask.Tag = "Task"
        Me.btnEditTask.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnDeleteTask
        '
        Me.btnDeleteTask.Caption = "Delete"
        Me.btnDeleteTask.Glyph = CType(resources.GetObject("btnDeleteTask.Glyph"), System.Drawing.Image)
        Me.btnDeleteTask.Hint = "Delete Task"
        Me.btnDeleteTask.Id = 307
        Me.btnDeleteTask.MinSize = New System.Drawing.Size(50, 0)
        Me.btnDeleteTask.Name = "btnDeleteTask"
        Me.btnDeleteTask.Tag = "Task"
        Me.btnDeleteTask.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnPriority
        '
        Me.btnPriority.Caption = "Priority"
        Me.btnPriority.Glyph = CType(resources.GetObject("btnPriority.Glyph"), System.Drawing.Image)
        Me.btnPriority.Hint = "High Priority"
        Me.btnPriority.Id = 308
        Me.btnPriority.MinSize = New System.Drawing.Size(50, 0)
        Me.btnPriority.Name = "btnPriority"
        Me.btnPriority.Tag = "Task"
        Me.btnPriority.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnMarkDone
        '
        Me.btnMarkDone.Caption = "Done"
        Me.btnMarkDone.Glyph = CType(resources.GetObject("btnMarkDone.Glyph"), System.Drawing.Image)
        Me.btnMarkDone.Hint = "Mark Done"
        Me.btnMarkDone.Id = 309
        Me.btnMarkDone.MinSize = New System.Drawing.Size(50, 0)
        Me.btnMarkDone.Name = "btnMarkDone"
        Me.btnMarkDone.Tag = "Task"
        Me.btnMarkDone.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnFileTask
        '
        Me.btnFileTask.Caption = "File"
        Me.btnFileTask.Glyph = CType(resources.GetObject("btnFileTask.Glyph"), System.Drawing.Image)
        Me.btnFileTask.Hint = "File Task"
        Me.btnFileTask.Id = 310
        Me.btnFileTask.MinSize = New System.Drawing.Size(50, 0)
        Me.btnFileTask.Name = "btnFileTask"
        Me.btnFileTask.Tag = "Task"
        Me.btnFileTask.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnNew
        '
        Me.btnNew.Caption = "New"
        Me.btnNew.Glyph = CType(resources.GetObject("btnNew.Glyph"), System.Drawing.Image)
        Me.btnNew.Hint = "New Cabinet/Folder"
        Me.btnNew.Id = 311
        Me.btnNew.MinSize = New System.Drawing.Size(50, 0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Tag = "Explorer"
        '
        'btnAddDocs
        '
        Me.btnAddDocs.Caption = "Import"
        Me.btnAddDocs.Glyph = CType(resources.GetObject("btnAddDocs.Glyph"), System.Drawing.Image)
        Me.btnAddDocs.Hint = "Import Docs"
        Me.btnAddDocs.Id = 312
        Me.btnAddDocs.MinSize = New System.Drawing.Size(50, 0)
        Me.btnAddDocs.Name = "btnAddDocs"
        Me.btnAddDocs.Tag = "Explorer"
        '
        'btnScanner
        '
        Me.btnScanner.Caption = "Scan"
        Me.btnScanner.Glyph = CType(resources.GetObject("btnScanner.Glyph"), System.Drawing.Image)
        Me.btnScanner.Hint = "Scan Document"
        Me.btnScanner.Id = 313
        Me.btnScanner.MinSize = New System.Drawing.Size(50, 0)
        Me.btnScanner.Name = "btnScanner"
        Me.btnScanner.Tag = "Explorer"
        '
        'btnCut
        '
        Me.btnCut.Caption = "Cut"
        Me.btnCut.Glyph = CType(resources.GetObject("btnCut.Glyph"), System.Drawing.Image)
        Me.btnCut.Hint = "Cut"
        Me.btnCut.Id = 314
        Me.btnCut.MinSize = New System.Drawing.Size(50, 0)
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Tag = "Explorer"
        '
        'btnCopy
        '
        Me.btnCopy.Caption = "Copy"
        Me.btnCopy.Glyph = CType(resources.GetObject("btnCopy.Glyph"), System.Drawing.Image)
        Me.btnCopy.Hint = "Copy"
        Me.btnCopy.Id = 315
        Me.btnCopy.MinSize = New System.Drawing.Size(50, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Tag = "Explorer"
        '
        'btnPaste
        '
        Me.btnPaste.Caption = "Paste"
        Me.btnPaste.Glyph = CType(resources.GetObject("btnPaste.Glyph"), System.Drawing.Image)
        Me.btnPaste.Hint = "Paste"
        Me.btnPaste.Id = 316
        Me.btnPaste.MinSize = New System.Drawing.Size(50, 0)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Tag = "Explorer"
        '
        'btnDelete
        '
        Me.btnDelete.Caption = "Delete"
        Me.btnDelete.Glyph = CType(resources.GetObject("btnDelete.Glyph"), System.Drawing.Image)
        Me.btnDelete.Hint = "Delete"
        Me.btnDelete.Id = 317
        Me.btnDelete.MinSize = New System.Drawing.Size(50, 0)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Tag = "ExplorerSearch"
        '
        'btnRecyclebin
        '
        Me.btnRecyclebin.Caption = "Recycle Bin"
        Me.btnRecyclebin.Glyph = CType(resources.GetObject("btnRecyclebin.Glyph"), System.Drawing.Image)
        Me.btnRecyclebin.Hint = "Recycle Bin"
        Me.btnRecyclebin.Id = 318
        Me.btnRecyclebin.MinSize = New System.Drawing.Size(65, 0)
        Me.btnRecyclebin.Name = "btnRecyclebin"
        Me.btnRecyclebin.Tag = "Explorer"
        '
        'btnSS
        '
        Me.btnSS.Caption = "Save Search"
        Me.btnSS.Glyph = CType(resources.GetObject("btnSS.Glyph"), System.Drawing.Image)
        Me.btnSS.Hint = "Save Search"
        Me.btnSS.Id = 322
        Me.btnSS.MinSize = New System.Drawing.Size(75, 0)
        Me.btnSS.Name = "btnSS"
        Me.btnSS.Tag = "Search"
        Me.btnSS.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnSearch
        '
        Me.btnSearch.Caption = "Search"
        Me.btnSearch.Glyph = CType(resources.GetObject("btnSearch.Glyph"), System.Drawing.Image)
        Me.btnSearch.Hint = "Search"
        Me.btnSearch.Id = 320
        Me.btnSearch.MinSize = New System.Drawing.Size(50, 0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Tag = ""
        '
        'btnTask
        '
        Me.btnTask.Caption = "Tasks"
        Me.btnTask.Glyph = CType(resources.GetObject("btnTask.Glyph"), System.Drawing.Image)
        Me.btnTask.Hint = "Tasks"
        Me.btnTask.Id = 319
        Me.btnTask.MinSize = New System.Drawing.Size(50, 0)
        Me.btnTask.Name = "btnTask"
        Me.btnTask.Tag = "ExplorerSearch"
        '
        'btnExplorer
        '
        Me.btnExplorer.Caption = "Explorer"
        Me.btnExplorer.Glyph = CType(resources.GetObject("btnExplorer.Glyph"), System.Drawing.Image)
        Me.btnExplorer.Hint = "Explorer"
        Me.btnExplorer.Id = 312
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.Tag = "TaskSearch"
        Me.btnExplorer.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'btnThumbnail
        '
        Me.btnThumbnail.Caption = "Thumbnail"
        Me.btnThumbnail.Glyph = CType(resources.GetObject("btnThumbnail.Glyph"), System.Drawing.Image)
        Me.btnThumbnail.Id = 332
        Me.btnThumbnail.MinSize = New System.Drawing.Size(70, 0)
        Me.btnThumbnail.Name = "btnThumbnail"
        Me.btnThumbnail.Tag = "ExplorerSearch"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarMain
        Me.barDockControlTop.Size = New System.Drawing.Size(976, 81)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 665)
        Me.barDockControlBottom.Manager = Me.BarMain
        Me.barDockControlBottom.Size = New System.Drawing.Size(976, 28)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 81)
        Me.barDockControlLeft.Manager = Me.BarMain
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 584)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(976, 81)
        Me.barDockControlRight.Manager = Me.BarMain
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 584)
        '
        'detDocManager
        '
        Me.detDocManager.Form = Me
        Me.detDocManager.HiddenPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {Me.docPnlDet})
        Me.detDocManager.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "System.Windows.Forms.StatusBar"})
        '
        'docPnlDet
        '
        Me.docPnlDet.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.docPnlDet.Appearance.Options.UseFont = True
        Me.docPnlDet.Controls.Add(Me.DockPanel1_Container)
        Me.docPnlDet.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.docPnlDet.FloatSize = New System.Drawing.Size(150, 527)
        Me.docPnlDet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.docPnlDet.ID = New System.Guid("e5703119-95ee-4b80-9985-120de08e54c4")
        Me.docPnlDet.Location = New System.Drawing.Point(787, 61)
        Me.docPnlDet.Name = "docPnlDet"
        Me.docPnlDet.Options.AllowDockBottom = False
        Me.docPnlDet.Options.AllowDockFill = False
        Me.docPnlDet.Options.AllowDockLeft = False
        Me.docPnlDet.Options.AllowDockTop = False
        Me.docPnlDet.Options.FloatOnDblClick = False
        Me.docPnlDet.Options.ShowAutoHideButton = False
        Me.docPnlDet.Options.ShowMaximizeButton = False
        Me.docPnlDet.SavedDock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.docPnlDet.SavedIndex = 0
        Me.docPnlDet.Size = New System.Drawing.Size(117, 613)
        Me.docPnlDet.Text = "PROFILE"
        Me.docPnlDet.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Hidden
        '
        'DockPanel1_Container
        '
        Me.DockPanel1_Container.Controls.Add(Me.gdProf1)
        Me.DockPanel1_Container.Controls.Add(Me.lblAcc)
        Me.DockPanel1_Container.Controls.Add(Me.lblOut)
        Me.DockPanel1_Container.Controls.Add(Me.lblVer)
        Me.DockPanel1_Container.Controls.Add(Me.lblOwn)
        Me.DockPanel1_Container.Controls.Add(Me.lblAccsed)
        Me.DockPanel1_Container.Controls.Add(Me.lblCout)
        Me.DockPanel1_Container.Controls.Add(Me.lblVersion)
        Me.DockPanel1_Container.Controls.Add(Me.lblOwner)
        Me.DockPanel1_Container.Controls.Add(Me.LblOtherInformation)
        Me.DockPanel1_Container.Controls.Add(Me.lblProf)
        Me.DockPanel1_Container.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DockPanel1_Container.Location = New System.Drawing.Point(3, 25)
        Me.DockPanel1_Container.Name = "DockPanel1_Container"
        Me.DockPanel1_Container.Size = New System.Drawing.Size(111, 585)
        Me.DockPanel1_Container.TabIndex = 0
        '
        'gdProf1
        '
        Me.gdProf1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gdProf1.EmbeddedNavigator.Name = ""
        Me.gdProf1.Location = New System.Drawing.Point(0, 21)
        Me.gdProf1.MainView = Me.gvProf1
        Me.gdProf1.Name = "gdProf1"
        Me.gdProf1.Size = New System.Drawing.Size(112, 571)
        Me.gdProf1.TabIndex = 22
        Me.gdProf1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvProf1})
        '
        'gvProf1
        '
        Me.gvProf1.Appearance.EvenRow.BackColor = System.Drawing.Color.LightSteelBlue
        Me.gvProf1.Appearance.EvenRow.BorderColor = System.Drawing.Color.LightSteelBlue
        Me.gvProf1.Appearance.EvenRow.ForeColor = System.Drawing.Color.White
        Me.gvProf1.Appearance.EvenRow.Options.UseBackColor = True
        Me.gvProf1.Appearance.EvenRow.Options.UseBorderColor = True
        Me.gvProf1.Appearance.OddRow.BackColor = System.Drawing.Color.White
        Me.gvProf1.Appearance.OddRow.BorderColor = System.Drawing.Color.White
        Me.gvProf1.Appearance.OddRow.Options.UseBackColor = True
        Me.gvProf1.Appearance.OddRow.Options.UseBorderColor = True
        Me.gvProf1.GridControl = Me.gdProf1
        Me.gvProf1.Name = "gvProf1"
        Me.gvProf1.OptionsView.EnableAppearanceEvenRow = True
        Me.gvProf1.OptionsView.EnableAppearanceOddRow = True
        Me.gvProf1.OptionsView.ShowColumnHeaders = False
        Me.gvProf1.OptionsView.ShowGroupPanel = False
        Me.gvProf1.OptionsView.ShowIndicator = False
        '
        'lblAcc
        '
        Me.lblAcc.BackColor = System.Drawing.Color.Transparent
        Me.lblAcc.Location = New System.Drawing.Point(88, 432)
        Me.lblAcc.Name = "lblAcc"
        Me.lblAcc.Size = New System.Drawing.Size(88, 16)
        Me.lblAcc.TabIndex = 21
        Me.lblAcc.Visible = False
        '
        'lblOut
        '
        Me.lblOut.BackColor = System.Drawing.Color.Transparent
        Me.lblOut.Location = New System.Drawing.Point(88, 400)
        Me.lblOut.Name = "lblOut"
        Me.lblOut.Size = New System.Drawing.Size(88, 16)
        Me.lblOut.TabIndex = 20
        Me.lblOut.Visible = False
        '
        'lblVer
        '
        Me.lblVer.BackColor = System.Drawing.Color.Transparent
        Me.lblVer.Location = New System.Drawing.Point(88, 368)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(88, 16)
        Me.lblVer.TabIndex = 19
        Me.lblVer.Visible = False
        '
        'lblOwn
        '
        Me.lblOwn.BackColor = System.Drawing.Color.Transparent
        Me.lblOwn.Location = New System.Drawing.Point(88, 336)
        Me.lblOwn.Name = "lblOwn"
        Me.lblOwn.Size = New System.Drawing.Size(88, 16)
        Me.lblOwn.TabIndex = 18
        Me.lblOwn.Visible = False
        '
        'lblAccsed
        '
        Me.lblAccsed.BackColor = System.Drawing.Color.Transparent
        Me.lblAccsed.Location = New System.Drawing.Point(8, 432)
        Me.lblAccsed.Name = "lblAccsed"
        Me.lblAccsed.Size = New System.Drawing.Size(56, 16)
        Me.lblAccsed.TabIndex = 17
        Me.lblAccsed.Text = "Accessed:"
        Me.lblAccsed.Visible = False
        '
        'lblCout
        '
        Me.lblCout.BackColor = System.Drawing.Color.Transparent
        Me.lblCout.Location = New System.Drawing.Point(8, 400)
        Me.lblCout.Name = "lblCout"
        Me.lblCout.Size = New System.Drawing.Size(56, 16)
        Me.lblCout.TabIndex = 16
        Me.lblCout.Text = "Out by:"
        Me.lblCout.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Location = New System.Drawing.Point(8, 368)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(56, 16)
        Me.lblVersion.TabIndex = 15
        Me.lblVersion.Text = "Version:"
        Me.lblVersion.Visible = False
        '
        'lblOwner
        '
        Me.lblOwner.BackColor = System.Drawing.Color.Transparent
        Me.lblOwner.Location = New System.Drawing.Point(8, 336)
        Me.lblOwner.Name = "lblOwner"
        Me.lblOwner.Size = New System.Drawing.Size(56, 16)
        Me.lblOwner.TabIndex = 14
        Me.lblOwner.Text = "Owner:"
        Me.lblOwner.Visible = False
        '
        'LblOtherInformation
        '
        Me.LblOtherInformation.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblOtherInformation.BackColor = System.Drawing.SystemColors.Control
        Me.LblOtherInformation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblOtherInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblOtherInformation.Location = New System.Drawing.Point(0, 297)
        Me.LblOtherInformation.Name = "LblOtherInformation"
        Me.LblOtherInformation.Size = New System.Drawing.Size(162, 20)
        Me.LblOtherInformation.TabIndex = 11
        Me.LblOtherInformation.Text = "Other Infromation:"
        Me.LblOtherInformation.Visible = False
        '
        'lblProf
        '
        Me.lblProf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProf.BackColor = System.Drawing.SystemColors.Control
        Me.lblProf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProf.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProf.Location = New System.Drawing.Point(0, 0)
        Me.lblProf.Name = "lblProf"
        Me.lblProf.Size = New System.Drawing.Size(162, 20)
        Me.lblProf.TabIndex = 10
        '
        'imlTaskActions
        '
        Me.imlTaskActions.ImageStream = CType(resources.GetObject("imlTaskActions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTaskActions.TransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.imlTaskActions.Images.SetKeyName(0, "")
        Me.imlTaskActions.Images.SetKeyName(1, "")
        Me.imlTaskActions.Images.SetKeyName(2, "")
        Me.imlTaskActions.Images.SetKeyName(3, "")
        Me.imlTaskActions.Images.SetKeyName(4, "")
        Me.imlTaskActions.Images.SetKeyName(5, "")
        Me.imlTaskActions.Images.SetKeyName(6, "")
        Me.imlTaskActions.Images.SetKeyName(7, "")
        Me.imlTaskActions.Images.SetKeyName(8, "")
        Me.imlTaskActions.Images.SetKeyName(9, "")
        '
        'mmFileLogOut
        '
        Me.mmFileLogOut.Caption = "File"
        Me.mmFileLogOut.Id = 0
        Me.mmFileLogOut.Name = "mmFileLogOut"
        '
        'miNewCabinet
        '
        Me.miNewCabinet.Caption = "Cabinet"
        Me.miNewCabinet.Id = 4
        Me.miNewCabinet.Name = "miNewCabinet"
        '
        'miNewFolder
        '
        Me.miNewFolder.Caption = "Folder"
        Me.miNewFolder.Id = 5
        Me.miNewFolder.Name = "miNewFolder"
        '
        'BarBtnDelete
        '
        Me.BarBtnDelete.Caption = "Delete"
        Me.BarBtnDelete.Id = 9
        Me.BarBtnDelete.Name = "BarBtnDelete"
        '
        'miTreelistDelete
        '
        Me.miTreelistDelete.Caption = "Treelist"
        Me.miTreelistDelete.Id = 12
        Me.miTreelistDelete.Name = "miTreelistDelete"
        '
        'miGridviewDelete
        '
        Me.miGridviewDelete.Caption = "Gridview"
        Me.miGridviewDelete.Id = 13
        Me.miGridviewDelete.Name = "miGridviewDelete"
        '
        'miPop_Delete
        '
        Me.miPop_Delete.Caption = "&Delete"
        Me.miPop_Delete.Id = 23
        Me.miPop_Delete.Name = "miPop_Delete"
        '
        'miPopup_AddDocs
        '
        Me.miPopup_AddDocs.Caption = "&Import Docs"
        Me.miPopup_AddDocs.Id = 24
        Me.miPopup_AddDocs.Name = "miPopup_AddDocs"
        '
        'miPopupNewTab
        '
        Me.miPopupNewTab.Caption = "Open in &NewTab"
        Me.miPopupNewTab.Id = 41
        Me.miPopupNewTab.Name = "miPopupNewTab"
        '
        'mi_popDelFileFolder
        '
        Me.mi_popDelFileFolder.Caption = "&Delete"
        Me.mi_popDelFileFolder.Id = 42
        Me.mi_popDelFileFolder.Name = "mi_popDelFileFolder"
        '
        'mi_popAddDocs
        '
        Me.mi_popAddDocs.Caption = "&Import Docs"
        Me.mi_popAddDocs.Id = 43
        Me.mi_popAddDocs.Name = "mi_popAddDocs"
        '
        'bbtnShowAudit
        '
        Me.bbtnShowAudit.Caption = "Show Audit"
        Me.bbtnShowAudit.Id = 45
        Me.bbtnShowAudit.Name = "bbtnShowAudit"
        '
        'mi_btnShowaudit
        '
        Me.mi_btnShowaudit.Caption = "Audit Trai&l"
        Me.mi_btnShowaudit.Id = 46
        Me.mi_btnShowaudit.Name = "mi_btnShowaudit"
        '
        'miPopupProfile
        '
        Me.miPopupProfile.Caption = "Pro&file"
        Me.miPopupProfile.Id = 47
        Me.miPopupProfile.Name = "miPopupProfile"
        '
        'btnCabinet
        '
        Me.btnCabinet.Caption = "New Cabinet"
        Me.btnCabinet.Glyph = CType(resources.GetObject("btnCabinet.Glyph"), System.Drawing.Image)
        Me.btnCabinet.Id = 49
        Me.btnCabinet.Name = "btnCabinet"
        Me.btnCabinet.Tag = "Explorer"
        '
        'mi_btnShowVersion
        '
        Me.mi_btnShowVersion.Caption = "&Version History"
        Me.mi_btnShowVersion.Id = 51
        Me.mi_btnShowVersion.Name = "mi_btnShowVersion"
        '
        'BarMdiChildrenListDel
        '
        Me.BarMdiChildrenListDel.Caption = "del"
        Me.BarMdiChildrenListDel.Id = 55
        Me.BarMdiChildrenListDel.Name = "BarMdiChildrenListDel"
        '
        'BarMdiChildrenListEdit
        '
        Me.BarMdiChildrenListEdit.Caption = "Edit"
        Me.BarMdiChildrenListEdit.Id = 56
        Me.BarMdiChildrenListEdit.Name = "BarMdiChildrenListEdit"
        '
        'miPopupRefresh
        '
        Me.miPopupRefresh.Caption = "&Refresh"
        Me.miPopupRefresh.Id = 61
        Me.miPopupRefresh.Name = "miPopupRefresh"
        '
        'mi_btnCut
        '
        Me.mi_btnCut.Caption = "Cu&t"
        Me.mi_btnCut.Id = 63
        Me.mi_btnCut.Name = "mi_btnCut"
        '
        'mi_btnCopy
        '
        Me.mi_btnCopy.Caption = "Cop&y"
        Me.mi_btnCopy.Id = 64
        Me.mi_btnCopy.Name = "mi_btnCopy"
        '
        'mi_btnPaste
        '
        Me.mi_btnPaste.Caption = "P&aste"
        Me.mi_btnPaste.Id = 65
        Me.mi_btnPaste.Name = "mi_btnPaste"
        '
        'mi_popsendto
        '
        Me.mi_popsendto.Caption = "&Export To"
        Me.mi_popsendto.Id = 70
        Me.mi_popsendto.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popEmailDlg), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popFolderDlg)})
        Me.mi_popsendto.Name = "mi_popsendto"
        '
        'mi_popEmailDlg
        '
        Me.mi_popEmailDlg.Caption = "&Email As Attachment"
        Me.mi_popEmailDlg.Id = 72
        Me.mi_popEmailDlg.Name = "mi_popEmailDlg"
        '
        'mi_popFolderDlg
        '
        Me.mi_popFolderDlg.Caption = "&Folder"
        Me.mi_popFolderDlg.Id = 71
        Me.mi_popFolderDlg.Name = "mi_popFolderDlg"
        '
        'miPopup_NewCabinet
        '
        Me.miPopup_NewCabinet.Caption = "New &Cabinet"
        Me.miPopup_NewCabinet.Id = 73
        Me.miPopup_NewCabinet.Name = "miPopup_NewCabinet"
        '
        'miPopup_NewCabFolder
        '
        Me.miPopup_NewCabFolder.Caption = "New &Folder/Cabinet"
        Me.miPopup_NewCabFolder.Id = 74
        Me.miPopup_NewCabFolder.Name = "miPopup_NewCabFolder"
        '
        'miPopup_Scan
        '
        Me.miPopup_Scan.Caption = "&Scan Docs"
        Me.miPopup_Scan.Id = 76
        Me.miPopup_Scan.Name = "miPopup_Scan"
        '
        'miPopup_SendTo
        '
        Me.miPopup_SendTo.Caption = "Send To"
        Me.miPopup_SendTo.Id = 77
        Me.miPopup_SendTo.Name = "miPopup_SendTo"
        '
        'BarbtnSendto
        '
        Me.BarbtnSendto.Caption = "Sent To"
        Me.BarbtnSendto.Edit = Me.RepositoryItemTextEdit1
        Me.BarbtnSendto.Id = 78
        Me.BarbtnSendto.Name = "BarbtnSendto"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'miPopup_SentTo
        '
        Me.miPopup_SentTo.Caption = "&Export To"
        Me.miPopup_SentTo.Id = 79
        Me.miPopup_SentTo.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_Email), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_SentToFolder)})
        Me.miPopup_SentTo.Name = "miPopup_SentTo"
        '
        'miPopup_Email
        '
        Me.miPopup_Email.Caption = "&Email As Attachment"
        Me.miPopup_Email.Id = 80
        Me.miPopup_Email.Name = "miPopup_Email"
        '
        'miPopup_SentToFolder
        '
        Me.miPopup_SentToFolder.Caption = "&Folder"
        Me.miPopup_SentToFolder.Id = 81
        Me.miPopup_SentToFolder.Name = "miPopup_SentToFolder"
        '
        'miPopup_Cut
        '
        Me.miPopup_Cut.Caption = "&Cut"
        Me.miPopup_Cut.Id = 82
        Me.miPopup_Cut.Name = "miPopup_Cut"
        '
        'miNewTask
        '
        Me.miNewTask.Caption = "New Task"
        Me.miNewTask.Id = 83
        Me.miNewTask.Name = "miNewTask"
        '
        'miEditTask
        '
        Me.miEditTask.Caption = "Edit"
        Me.miEditTask.Id = 84
        Me.miEditTask.Name = "miEditTask"
        '
        'miDeleteTask
        '
        Me.miDeleteTask.Caption = "Delete"
        Me.miDeleteTask.Id = 85
        Me.miDeleteTask.Name = "miDeleteTask"
        '
        'miPriority
        '
        Me.miPriority.Caption = "High Priority"
        Me.miPriority.Id = 86
        Me.miPriority.Name = "miPriority"
        '
        'miMarkDone
        '
        Me.miMarkDone.Caption = "Mark Done"
        Me.miMarkDone.Id = 87
        Me.miMarkDone.Name = "miMarkDone"
        '
        'miFileTask
        '
        Me.miFileTask.Caption = "File Task"
        Me.miFileTask.Id = 88
        Me.miFileTask.Name = "miFileTask"
        '
        'imPopup_Cut
        '
        Me.imPopup_Cut.Caption = "Cu&t"
        Me.imPopup_Cut.Id = 90
        Me.imPopup_Cut.Name = "imPopup_Cut"
        '
        'imPopup_Copy
        '
        Me.imPopup_Copy.Caption = "Cop&y"
        Me.imPopup_Copy.Id = 91
        Me.imPopup_Copy.Name = "imPopup_Copy"
        '
        'imPopup_Paste
        '
        Me.imPopup_Paste.Caption = "P&aste"
        Me.imPopup_Paste.Id = 92
        Me.imPopup_Paste.Name = "imPopup_Paste"
        '
        'imPopup_Rename
        '
        Me.imPopup_Rename.Caption = "Rena&me"
        Me.imPopup_Rename.Id = 93
        Me.imPopup_Rename.Name = "imPopup_Rename"
        '
        'miPopup_Property
        '
        Me.miPopup_Property.Caption = "&Properties"
        Me.miPopup_Property.Id = 94
        Me.miPopup_Property.Name = "miPopup_Property"
        '
        'imPopup_BurnCD
        '
        Me.imPopup_BurnCD.Caption = "&Burn to CD/DVD"
        Me.imPopup_BurnCD.Id = 95
        Me.imPopup_BurnCD.Name = "imPopup_BurnCD"
        '
        'BarBtnSep
        '
        Me.BarBtnSep.Caption = "-"
        Me.BarBtnSep.Id = 96
        Me.BarBtnSep.Name = "BarBtnSep"
        '
        'imPopupGV_NewTab
        '
        Me.imPopupGV_NewTab.Caption = "Open in &New Tab"
        Me.imPopupGV_NewTab.Id = 97
        Me.imPopupGV_NewTab.Name = "imPopupGV_NewTab"
        '
        'imPopupGV_Open
        '
        Me.imPopupGV_Open.Caption = "&View"
        Me.imPopupGV_Open.Id = 98
        Me.imPopupGV_Open.Name = "imPopupGV_Open"
        '
        'imPopupGV_Cut
        '
        Me.imPopupGV_Cut.Caption = "Cu&t"
        Me.imPopupGV_Cut.Id = 99
        Me.imPopupGV_Cut.Name = "imPopupGV_Cut"
        '
        'imPopupGV_Copy
        '
        Me.imPopupGV_Copy.Caption = "Cop&y"
        Me.imPopupGV_Copy.Id = 100
        Me.imPopupGV_Copy.Name = "imPopupGV_Copy"
        '
        'imPopupGV_Paste
        '
        Me.imPopupGV_Paste.Caption = "&Paste"
        Me.imPopupGV_Paste.Id = 101
        Me.imPopupGV_Paste.Name = "imPopupGV_Paste"
        '
        'imPopupGV_Rename
        '
        Me.imPopupGV_Rename.Caption = "Rena&me"
        Me.imPopupGV_Rename.Id = 102
        Me.imPopupGV_Rename.Name = "imPopupGV_Rename"
        '
        'imPopupGV_Search
        '
        Me.imPopupGV_Search.Caption = "Searc&h"
        Me.imPopupGV_Search.Id = 103
        Me.imPopupGV_Search.Name = "imPopupGV_Search"
        '
        'imPopupGV_Property
        '
        Me.imPopupGV_Property.Caption = "&Properties"
        Me.imPopupGV_Property.Id = 104
        Me.imPopupGV_Property.Name = "imPopupGV_Property"
        '
        'imPopupGV_SelectAll
        '
        Me.imPopupGV_SelectAll.Caption = "Select &All"
        Me.imPopupGV_SelectAll.Id = 105
        Me.imPopupGV_SelectAll.Name = "imPopupGV_SelectAll"
        '
        'mi_PopCheckinOut
        '
        Me.mi_PopCheckinOut.Caption = "Chec&k Out"
        Me.mi_PopCheckinOut.Id = 106
        Me.mi_PopCheckinOut.Name = "mi_PopCheckinOut"
        '
        'imPopupGV_Refresh
        '
        Me.imPopupGV_Refresh.Caption = "&Refresh"
        Me.imPopupGV_Refresh.Id = 107
        Me.imPopupGV_Refresh.Name = "imPopupGV_Refresh"
        '
        'imPopupGV_UndoCheckout
        '
        Me.imPopupGV_UndoCheckout.Caption = "&Undo Check Out"
        Me.imPopupGV_UndoCheckout.Id = 110
        Me.imPopupGV_UndoCheckout.Name = "imPopupGV_UndoCheckout"
        '
        'imPopupGV_BurnCD
        '
        Me.imPopupGV_BurnCD.Caption = "&Burn to CD/DVD"
        Me.imPopupGV_BurnCD.Id = 111
        Me.imPopupGV_BurnCD.Name = "imPopupGV_BurnCD"
        '
        'imPopupGV_newFolder
        '
        Me.imPopupGV_newFolder.Caption = "New &Folder"
        Me.imPopupGV_newFolder.Id = 112
        Me.imPopupGV_newFolder.Name = "imPopupGV_newFolder"
        Me.imPopupGV_newFolder.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'imPopupGV_Scan
        '
        Me.imPopupGV_Scan.Caption = "&Scan Docs"
        Me.imPopupGV_Scan.Id = 113
        Me.imPopupGV_Scan.Name = "imPopupGV_Scan"
        '
        'imPopupGVB_NewCabinet
        '
        Me.imPopupGVB_NewCabinet.Caption = "New Cabinet/&Folder"
        Me.imPopupGVB_NewCabinet.Id = 114
        Me.imPopupGVB_NewCabinet.Name = "imPopupGVB_NewCabinet"
        '
        'BarSubArrangeIcon
        '
        Me.BarSubArrangeIcon.Caption = "&Arrange Icons"
        Me.BarSubArrangeIcon.Id = 116
        Me.BarSubArrangeIcon.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.im_Byname), New DevExpress.XtraBars.LinkPersistInfo(Me.im_BySize), New DevExpress.XtraBars.LinkPersistInfo(Me.im_ByDate)})
        Me.BarSubArrangeIcon.Name = "BarSubArrangeIcon"
        '
        'im_Byname
        '
        Me.im_Byname.Caption = "by &Name"
        Me.im_Byname.Id = 118
        Me.im_Byname.Name = "im_Byname"
        '
        'im_BySize
        '
        Me.im_BySize.Caption = "by &Size"
        Me.im_BySize.Id = 120
        Me.im_BySize.Name = "im_BySize"
        '
        'im_ByDate
        '
        Me.im_ByDate.Caption = "by &Date"
        Me.im_ByDate.Id = 121
        Me.im_ByDate.Name = "im_ByDate"
        '
        'BarSubByName
        '
        Me.BarSubByName.Caption = "By &Name"
        Me.BarSubByName.Id = 117
        Me.BarSubByName.Name = "BarSubByName"
        '
        'im_ByType
        '
        Me.im_ByType.Caption = "by &Type"
        Me.im_ByType.Id = 119
        Me.im_ByType.Name = "im_ByType"
        '
        'imPopupGVB_Paste
        '
        Me.imPopupGVB_Paste.Caption = "P&aste"
        Me.imPopupGVB_Paste.Id = 122
        Me.imPopupGVB_Paste.Name = "imPopupGVB_Paste"
        '
        'imPopupGVB_Refresh
        '
        Me.imPopupGVB_Refresh.Caption = "&Refresh"
        Me.imPopupGVB_Refresh.Id = 123
        Me.imPopupGVB_Refresh.Name = "imPopupGVB_Refresh"
        '
        'miPopupGVB_Customise
        '
        Me.miPopupGVB_Customise.Caption = "Customi&ze Fields"
        Me.miPopupGVB_Customise.Id = 124
        Me.miPopupGVB_Customise.Name = "miPopupGVB_Customise"
        '
        'miPopupGVB_Search
        '
        Me.miPopupGVB_Search.Caption = "&Search"
        Me.miPopupGVB_Search.Id = 125
        Me.miPopupGVB_Search.Name = "miPopupGVB_Search"
        '
        'miPopupGVB_CloseTab
        '
        Me.miPopupGVB_CloseTab.Caption = "&Close Tab"
        Me.miPopupGVB_CloseTab.Id = 126
        Me.miPopupGVB_CloseTab.Name = "miPopupGVB_CloseTab"
        '
        'imPopupGVB_AddDocs
        '
        Me.imPopupGVB_AddDocs.Caption = "&Import Docs"
        Me.imPopupGVB_AddDocs.Id = 127
        Me.imPopupGVB_AddDocs.Name = "imPopupGVB_AddDocs"
        '
        'miPopupGVB_Scan
        '
        Me.miPopupGVB_Scan.Caption = "&Scan Docs"
        Me.miPopupGVB_Scan.Id = 128
        Me.miPopupGVB_Scan.Name = "miPopupGVB_Scan"
        '
        'mi_NewTab
        '
        Me.mi_NewTab.Caption = "&New Tab"
        Me.mi_NewTab.Id = 129
        Me.mi_NewTab.Name = "mi_NewTab"
        '
        'mi_Refresh
        '
        Me.mi_Refresh.Caption = "&Refresh"
        Me.mi_Refresh.Id = 130
        Me.mi_Refresh.Name = "mi_Refresh"
        '
        'mi_CloseAll
        '
        Me.mi_CloseAll.Caption = "Close &All Tabs"
        Me.mi_CloseAll.Id = 131
        Me.mi_CloseAll.Name = "mi_CloseAll"
        '
        'mi_CloseTab
        '
        Me.mi_CloseTab.Caption = "&Close Tab"
        Me.mi_CloseTab.Id = 132
        Me.mi_CloseTab.Name = "mi_CloseTab"
        '
        'mi_popCheckin
        '
        Me.mi_popCheckin.Caption = "Check I&n"
        Me.mi_popCheckin.Id = 133
        Me.mi_popCheckin.Name = "mi_popCheckin"
        '
        'BarSubItem6
        '
        Me.BarSubItem6.Caption = "&Help"
        Me.BarSubItem6.Id = 144
        Me.BarSubItem6.Name = "BarSubItem6"
        '
        'miByType
        '
        Me.miByType.Caption = "by Type"
        Me.miByType.Id = 153
        Me.miByType.Name = "miByType"
        '
        'miSecurity
        '
        Me.miSecurity.Caption = "Security"
        Me.miSecurity.Id = 171
        Me.miSecurity.Name = "miSecurity"
        '
        'miProfile
        '
        Me.miProfile.Caption = "Properties"
        Me.miProfile.Id = 172
        Me.miProfile.Name = "miProfile"
        '
        'miPrint
        '
        Me.miPrint.Caption = "&Print"
        Me.miPrint.Id = 183
        Me.miPrint.Name = "miPrint"
        '
        'miOpen
        '
        Me.miOpen.Caption = "&Open"
        Me.miOpen.Id = 188
        Me.miOpen.Name = "miOpen"
        '
        'miCheckOut
        '
        Me.miCheckOut.Caption = "Chec&k Out"
        Me.miCheckOut.Id = 189
        Me.miCheckOut.Name = "miCheckOut"
        '
        'miCheckIn
        '
        Me.miCheckIn.Caption = "Check I&n"
        Me.miCheckIn.Id = 190
        Me.miCheckIn.Name = "miCheckIn"
        '
        'miRequestCheckIn
        '
        Me.miRequestCheckIn.Caption = "&Request Check In"
        Me.miRequestCheckIn.Id = 191
        Me.miRequestCheckIn.Name = "miRequestCheckIn"
        '
        'BtnLogOut
        '
        Me.BtnLogOut.Caption = "LogOut"
        Me.BtnLogOut.Id = 194
        Me.BtnLogOut.Name = "BtnLogOut"
        '
        'BarEditItem3
        '
        Me.BarEditItem3.Caption = "BarEditItem3"
        Me.BarEditItem3.Edit = Me.RepositoryItemTextEdit2
        Me.BarEditItem3.Id = 199
        Me.BarEditItem3.Name = "BarEditItem3"
        '
        'RepositoryItemTextEdit2
        '
        Me.RepositoryItemTextEdit2.AutoHeight = False
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'barbtnSep1
        '
        Me.barbtnSep1.Caption = "-"
        Me.barbtnSep1.Id = 200
        Me.barbtnSep1.Name = "barbtnSep1"
        '
        'Barbtnstatic
        '
        Me.Barbtnstatic.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.Barbtnstatic.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.Barbtnstatic.Id = 217
        Me.Barbtnstatic.Name = "Barbtnstatic"
        Me.Barbtnstatic.TextAlignment = System.Drawing.StringAlignment.Near
        Me.Barbtnstatic.Width = 32
        '
        'BarEditItem4
        '
        Me.BarEditItem4.Caption = "BarEditItem4"
        Me.BarEditItem4.Edit = Me.RepositoryItemTextEdit3
        Me.BarEditItem4.Id = 218
        Me.BarEditItem4.Name = "BarEditItem4"
        '
        'RepositoryItemTextEdit3
        '
        Me.RepositoryItemTextEdit3.AutoHeight = False
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'miOpen_Search
        '
        Me.miOpen_Search.Caption = "&Open"
        Me.miOpen_Search.Id = 234
        Me.miOpen_Search.Name = "miOpen_Search"
        '
        'miDelete_Search
        '
        Me.miDelete_Search.Caption = "&Delete"
        Me.miDelete_Search.Id = 235
        Me.miDelete_Search.Name = "miDelete_Search"
        '
        'miProperty_Search
        '
        Me.miProperty_Search.Caption = "&Properties"
        Me.miProperty_Search.Id = 236
        Me.miProperty_Search.Name = "miProperty_Search"
        '
        'miCheckout_Search
        '
        Me.miCheckout_Search.Caption = "Chec&k Out"
        Me.miCheckout_Search.Id = 240
        Me.miCheckout_Search.Name = "miCheckout_Search"
        '
        'miCheckin_Search
        '
        Me.miCheckin_Search.Caption = "Check I&n"
        Me.miCheckin_Search.Id = 241
        Me.miCheckin_Search.Name = "miCheckin_Search"
        '
        'miSendto_Search
        '
        Me.miSendto_Search.Caption = "Sendto"
        Me.miSendto_Search.Id = 242
        Me.miSendto_Search.Name = "miSendto_Search"
        '
        'miSubSendto_Search
        '
        Me.miSubSendto_Search.Caption = "&Export To"
        Me.miSubSendto_Search.Id = 243
        Me.miSubSendto_Search.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miEmail_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miFolder_Search)})
        Me.miSubSendto_Search.Name = "miSubSendto_Search"
        '
        'miEmail_Search
        '
        Me.miEmail_Search.Caption = "&Email As Attachment"
        Me.miEmail_Search.Id = 244
        Me.miEmail_Search.Name = "miEmail_Search"
        '
        'miFolder_Search
        '
        Me.miFolder_Search.Caption = "&Folder"
        Me.miFolder_Search.Id = 245
        Me.miFolder_Search.Name = "miFolder_Search"
        '
        'miBurn_Search
        '
        Me.miBurn_Search.Caption = "&Burn to CD/DVD"
        Me.miBurn_Search.Id = 246
        Me.miBurn_Search.Name = "miBurn_Search"
        '
        'miUndoCheckout_Search
        '
        Me.miUndoCheckout_Search.Caption = "&Undo Check Out"
        Me.miUndoCheckout_Search.Id = 247
        Me.miUndoCheckout_Search.Name = "miUndoCheckout_Search"
        '
        'miLocComp
        '
        Me.miLocComp.Caption = "&Local Computer"
        Me.miLocComp.Checked = True
        Me.miLocComp.Id = 253
        Me.miLocComp.Name = "miLocComp"
        '
        'misvNew
        '
        Me.misvNew.Caption = "&New"
        Me.misvNew.Id = 256
        Me.misvNew.Name = "misvNew"
        '
        'misvEdit
        '
        Me.misvEdit.Caption = "&Edit"
        Me.misvEdit.Id = 257
        Me.misvEdit.Name = "misvEdit"
        '
        'misvDelete
        '
        Me.misvDelete.Caption = "&Delete"
        Me.misvDelete.Id = 258
        Me.misvDelete.Name = "misvDelete"
        '
        'misvRefresh
        '
        Me.misvRefresh.Caption = "&Refresh"
        Me.misvRefresh.Id = 259
        Me.misvRefresh.Name = "misvRefresh"
        '
        'misvPrintAll
        '
        Me.misvPrintAll.Caption = "Print &All"
        Me.misvPrintAll.Id = 267
        Me.misvPrintAll.Name = "misvPrintAll"
        '
        'miscSinglePrint
        '
        Me.miscSinglePrint.Caption = "&Print"
        Me.miscSinglePrint.Id = 268
        Me.miscSinglePrint.Name = "miscSinglePrint"
        '
        'misvPrint
        '
        Me.misvPrint.Caption = "Print &Report"
        Me.misvPrint.Id = 269
        Me.misvPrint.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miscSinglePrint), New DevExpress.XtraBars.LinkPersistInfo(Me.misvPrintAll)})
        Me.misvPrint.Name = "misvPrint"
        '
        'misvprint1
        '
        Me.misvprint1.Caption = "&Current Item"
        Me.misvprint1.Id = 270
        Me.misvprint1.Name = "misvprint1"
        '
        'misvprintall1
        '
        Me.misvprintall1.Caption = "&Entire Category"
        Me.misvprintall1.Id = 271
        Me.misvprintall1.Name = "misvprintall1"
        '
        'misvOpen
        '
        Me.misvOpen.Caption = "&Open"
        Me.misvOpen.Id = 272
        Me.misvOpen.Name = "misvOpen"
        '
        'misvgdOpen
        '
        Me.misvgdOpen.Caption = "&Open"
        Me.misvgdOpen.Id = 273
        Me.misvgdOpen.Name = "misvgdOpen"
        '
        'misvgdNew
        '
        Me.misvgdNew.Caption = "&New"
        Me.misvgdNew.Id = 274
        Me.misvgdNew.Name = "misvgdNew"
        '
        'misvgdEdit
        '
        Me.misvgdEdit.Caption = "&Edit"
        Me.misvgdEdit.Id = 275
        Me.misvgdEdit.Name = "misvgdEdit"
        '
        'misvgdDelete
        '
        Me.misvgdDelete.Caption = "&Delete"
        Me.misvgdDelete.Id = 276
        Me.misvgdDelete.Name = "misvgdDelete"
        '
        'misvgdRefresh
        '
        Me.misvgdRefresh.Caption = "&Refresh"
        Me.misvgdRefresh.Id = 277
        Me.misvgdRefresh.Name = "misvgdRefresh"
        '
        'miOpenSystemTray
        '
        Me.miOpenSystemTray.Caption = "&Open Melranex"
        Me.miOpenSystemTray.Id = 278
        Me.miOpenSystemTray.Name = "miOpenSystemTray"
        '
        'miOption
        '
        Me.miOption.Caption = "&Program Options"
        Me.miOption.Id = 279
        Me.miOption.Name = "miOption"
        '
        'miDesktopTask
        '
        Me.miDesktopTask.Id = 280
        Me.miDesktopTask.Name = "miDesktopTask"
        '
        'miMelranexHelp
        '
        Me.miMelranexHelp.Caption = "Melranex &Help"
        Me.miMelranexHelp.Id = 281
        Me.miMelranexHelp.Name = "miMelranexHelp"
        '
        'miMelranexAbout
        '
        Me.miMelranexAbout.Caption = "&About"
        Me.miMelranexAbout.Id = 282
        Me.miMelranexAbout.Name = "miMelranexAbout"
        '
        'miCloseSystemTray
        '
        Me.miCloseSystemTray.Caption = "&Exit Melranex"
        Me.miCloseSystemTray.Id = 283
        Me.miCloseSystemTray.Name = "miCloseSystemTray"
        '
        'miSearch
        '
        Me.miSearch.Caption = "Searc&h"
        Me.miSearch.Id = 284
        Me.miSearch.Name = "miSearch"
        '
        'BarbutSep2
        '
        Me.BarbutSep2.Caption = "-"
        Me.BarbutSep2.Id = 285
        Me.BarbutSep2.Name = "BarbutSep2"
        '
        'BarSubPreviewImage
        '
        Me.BarSubPreviewImage.Caption = "Preview &Image"
        Me.BarSubPreviewImage.Id = 291
        Me.BarSubPreviewImage.Name = "BarSubPreviewImage"
        '
        'miCheckupdate
        '
        Me.miCheckupdate.Caption = "Check For Update"
        Me.miCheckupdate.Id = 298
        Me.miCheckupdate.Name = "miCheckupdate"
        '
        'btnOpenwith
        '
        Me.btnOpenwith.Caption = "Open &with..."
        Me.btnOpenwith.Id = 305
        Me.btnOpenwith.Name = "btnOpenwith"
        '
        'misvCloseSV
        '
        Me.misvCloseSV.Caption = "&Lock Safevault"
        Me.misvCloseSV.Id = 310
        Me.misvCloseSV.Name = "misvCloseSV"
        '
        'BarEditActive
        '
        Me.BarEditActive.Caption = "Activ"
        Me.BarEditActive.Edit = Me.RepositoryItemTextEdit4
        Me.BarEditActive.Id = 316
        Me.BarEditActive.Name = "BarEditActive"
        '
        'RepositoryItemTextEdit4
        '
        Me.RepositoryItemTextEdit4.AutoHeight = False
        Me.RepositoryItemTextEdit4.Name = "RepositoryItemTextEdit4"
        '
        'BarEditItem6
        '
        Me.BarEditItem6.Caption = "adsf"
        Me.BarEditItem6.Edit = Me.RepositoryItemTextEdit5
        Me.BarEditItem6.Id = 317
        Me.BarEditItem6.Name = "BarEditItem6"
        '
        'RepositoryItemTextEdit5
        '
        Me.RepositoryItemTextEdit5.AutoHeight = False
        Me.RepositoryItemTextEdit5.Name = "RepositoryItemTextEdit5"
        '
        'BarEditItem7
        '
        Me.BarEditItem7.Caption = "Activate Now"
        Me.BarEditItem7.Edit = Me.RepositoryItemHyperLinkEdit1
        Me.BarEditItem7.Id = 318
        Me.BarEditItem7.Name = "BarEditItem7"
        '
        'RepositoryItemHyperLinkEdit1
        '
        Me.RepositoryItemHyperLinkEdit1.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit1.Name = "RepositoryItemHyperLinkEdit1"
        '
        'BarLinkContainerItem1
        '
        Me.BarLinkContainerItem1.Caption = "Activate Now"
        Me.BarLinkContainerItem1.Id = 319
        Me.BarLinkContainerItem1.Name = "BarLinkContainerItem1"
        '
        'miArchive1
        '
        Me.miArchive1.Caption = "Archive Repository "
        Me.miArchive1.Id = 323
        Me.miArchive1.Name = "miArchive1"
        '
        'btnAddpages
        '
        Me.btnAddpages.Caption = "Add Pages..."
        Me.btnAddpages.Id = 334
        Me.btnAddpages.Name = "btnAddpages"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Manager = Me.BarMain
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'PopupMenu2
        '
        Me.PopupMenu2.Manager = Me.BarMain
        Me.PopupMenu2.Name = "PopupMenu2"
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlMain.Controls.Add(Me.tabcMain)
        Me.pnlMain.Controls.Add(Me.SplitterControl2)
        Me.pnlMain.Controls.Add(Me.SplitterControl1)
        Me.pnlMain.Controls.Add(Me.pnlTree)
        Me.pnlMain.Controls.Add(Me.GrpProfile)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 81)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(976, 584)
        Me.pnlMain.TabIndex = 12
        Me.pnlMain.Text = "PanelControl1"
        '
        'tabcMain
        '
        Me.tabcMain.AllowDrop = True
        Me.tabcMain.AppearancePage.Header.Options.UseTextOptions = True
        Me.tabcMain.AppearancePage.Header.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.tabcMain.AppearancePage.HeaderActive.Options.UseTextOptions = True
        Me.tabcMain.AppearancePage.HeaderActive.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.tabcMain.AppearancePage.HeaderDisabled.Options.UseTextOptions = True
        Me.tabcMain.AppearancePage.HeaderDisabled.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.tabcMain.AppearancePage.HeaderHotTracked.Options.UseTextOptions = True
        Me.tabcMain.AppearancePage.HeaderHotTracked.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.tabcMain.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.tabcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabcMain.HeaderButtons = CType((DevExpress.XtraTab.TabButtons.Close Or DevExpress.XtraTab.TabButtons.DropDown), DevExpress.XtraTab.TabButtons)
        Me.tabcMain.HeaderButtonsShowMode = DevExpress.XtraTab.TabButtonShowMode.Never
        Me.tabcMain.Location = New System.Drawing.Point(206, 0)
        Me.tabcMain.Name = "tabcMain"
        Me.tabcMain.Size = New System.Drawing.Size(620, 584)
        Me.tabcMain.TabIndex = 17
        Me.tabcMain.Text = "XtraTabControl1"
        '
        'SplitterControl2
        '
        Me.SplitterControl2.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.SplitterControl2.Appearance.Options.UseBackColor = True
        Me.SplitterControl2.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterControl2.Location = New System.Drawing.Point(826, 0)
        Me.SplitterControl2.Name = "SplitterControl2"
        Me.SplitterControl2.Size = New System.Drawing.Size(6, 584)
        Me.SplitterControl2.TabIndex = 22
        Me.SplitterControl2.TabStop = False
        Me.SplitterControl2.Visible = False
        '
        'SplitterControl1
        '
        Me.SplitterControl1.Location = New System.Drawing.Point(200, 0)
        Me.SplitterControl1.Name = "SplitterControl1"
        Me.SplitterControl1.Size = New System.Drawing.Size(6, 584)
        Me.SplitterControl1.TabIndex = 21
        Me.SplitterControl1.TabStop = False
        '
        'pnlTree
        '
        Me.pnlTree.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlTree.Controls.Add(Me.gbxSearch)
        Me.pnlTree.Controls.Add(Me.trvExplorer)
        Me.pnlTree.Controls.Add(Me.trvSearch)
        Me.pnlTree.Controls.Add(Me.trvTask)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(0, 0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(200, 584)
        Me.pnlTree.TabIndex = 20
        Me.pnlTree.Text = "PanelControl1"
        '
        'gbxSearch
        '
        Me.gbxSearch.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.gbxSearch.Appearance.ForeColor = System.Drawing.Color.Black
        Me.gbxSearch.Appearance.Options.UseBackColor = True
        Me.gbxSearch.Appearance.Options.UseForeColor = True
        Me.gbxSearch.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbxSearch.AppearanceCaption.Options.UseFont = True
        Me.gbxSearch.Controls.Add(Me.btnSaveSearch)
        Me.gbxSearch.Controls.Add(Me.pbxSearch)
        Me.gbxSearch.Controls.Add(Me.tbxSaveSearch)
        Me.gbxSearch.Controls.Add(Me.lblSaveSearch)
        Me.gbxSearch.Controls.Add(Me.btnstopSearch)
        Me.gbxSearch.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.gbxSearch.Location = New System.Drawing.Point(0, 464)
        Me.gbxSearch.Name = "gbxSearch"
        Me.gbxSearch.ShowCaption = False
        Me.gbxSearch.Size = New System.Drawing.Size(200, 120)
        Me.gbxSearch.TabIndex = 13
        Me.gbxSearch.Visible = False
        '
        'btnSaveSearch
        '
        Me.btnSaveSearch.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSaveSearch.Location = New System.Drawing.Point(-77, 56)
        Me.btnSaveSearch.Name = "btnSaveSearch"
        Me.btnSaveSearch.Size = New System.Drawing.Size(86, 25)
        Me.btnSaveSearch.TabIndex = 4
        Me.btnSaveSearch.Text = "Save Search"
        '
        'pbxSearch
        '
        Me.pbxSearch.BackColor = System.Drawing.Color.Transparent
        Me.pbxSearch.Image = CType(resources.GetObject("pbxSearch.Image"), System.Drawing.Image)
        Me.pbxSearch.Location = New System.Drawing.Point(48, 14)
        Me.pbxSearch.Name = "pbxSearch"
        Me.pbxSearch.Size = New System.Drawing.Size(68, 60)
        Me.pbxSearch.TabIndex = 5
        Me.pbxSearch.TabStop = False
        '
        'tbxSaveSearch
        '
        Me.tbxSaveSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbxSaveSearch.EditValue = ""
        Me.tbxSaveSearch.Location = New System.Drawing.Point(-76, -52)
        Me.tbxSaveSearch.Name = "tbxSaveSearch"
        Me.tbxSaveSearch.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.tbxSaveSearch.Size = New System.Drawing.Size(356, 20)
        Me.tbxSaveSearch.TabIndex = 3
        '
        'lblSaveSearch
        '
        Me.lblSaveSearch.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveSearch.ForeColor = System.Drawing.Color.Black
        Me.lblSaveSearch.Location = New System.Drawing.Point(8, 14)
        Me.lblSaveSearch.Name = "lblSaveSearch"
        Me.lblSaveSearch.Size = New System.Drawing.Size(148, 16)
        Me.lblSaveSearch.TabIndex = 2
        Me.lblSaveSearch.Text = "Save search criteria"
        '
        'btnstopSearch
        '
        Me.btnstopSearch.Location = New System.Drawing.Point(45, 82)
        Me.btnstopSearch.Name = "btnstopSearch"
        Me.btnstopSearch.Size = New System.Drawing.Size(75, 25)
        Me.btnstopSearch.TabIndex = 1
        Me.btnstopSearch.Text = "&Stop Search"
        '
        'trvExplorer
        '
        Me.trvExplorer.Appearance.HeaderPanel.Options.UseTextOptions = True
        Me.trvExplorer.Appearance.HeaderPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.trvExplorer.Appearance.HeaderPanel.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.trvExplorer.Appearance.HideSelectionRow.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.trvExplorer.Appearance.HideSelectionRow.ForeColor = System.Drawing.Color.Black
        Me.trvExplorer.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.trvExplorer.Appearance.HideSelectionRow.Options.UseForeColor = True
        Me.trvExplorer.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.trvColName, Me.trvColPath})
        Me.trvExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvExplorer.Location = New System.Drawing.Point(0, 0)
        Me.trvExplorer.Name = "trvExplorer"
        Me.trvExplorer.OptionsBehavior.DragNodes = True
        Me.trvExplorer.OptionsMenu.EnableColumnMenu = False
        Me.trvExplorer.OptionsMenu.EnableFooterMenu = False
        Me.trvExplorer.OptionsSelection.InvertSelection = True
        Me.trvExplorer.OptionsView.ShowHorzLines = False
        Me.trvExplorer.OptionsView.ShowIndicator = False
        Me.trvExplorer.OptionsView.ShowVertLines = False
        Me.trvExplorer.Size = New System.Drawing.Size(200, 584)
        Me.trvExplorer.TabIndex = 0
        '
        'trvColName
        '
        Me.trvColName.Caption = "Folders"
        Me.trvColName.FieldName = "trvColName"
        Me.trvColName.Name = "trvColName"
        Me.trvColName.OptionsColumn.AllowEdit = False
        Me.trvColName.OptionsColumn.AllowMove = False
        Me.trvColName.OptionsColumn.AllowSort = False
        Me.trvColName.VisibleIndex = 0
        '
        'trvColPath
        '
        Me.trvColPath.Caption = "Path"
        Me.trvColPath.FieldName = "trvColPath"
        Me.trvColPath.Name = "trvColPath"
        '
        'trvSearch
        '
        Me.trvSearch.AllowDrop = True
        Me.trvSearch.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn2})
        Me.trvSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvSearch.Location = New System.Drawing.Point(0, 0)
        Me.trvSearch.Name = "trvSearch"
        Me.trvSearch.BeginUnboundLoad()
        Me.trvSearch.AppendNode(New Object() {"Saved Search"}, -1, 13, 13, -1)
        Me.trvSearch.AppendNode(New Object() {"Checkout by"}, 0, 13, 0, -1)
        Me.trvSearch.AppendNode(New Object() {"Last 10 days modified"}, 0, 13, 13, -1)
        Me.trvSearch.EndUnboundLoad()
        Me.trvSearch.OptionsBehavior.CanCloneNodesOnDrop = True
        Me.trvSearch.OptionsMenu.EnableColumnMenu = False
        Me.trvSearch.OptionsSelection.InvertSelection = True
        Me.trvSearch.OptionsView.ShowHorzLines = False
        Me.trvSearch.OptionsView.ShowIndicator = False
        Me.trvSearch.OptionsView.ShowVertLines = False
        Me.trvSearch.SelectImageList = Me.imgFolder
        Me.trvSearch.Size = New System.Drawing.Size(200, 584)
        Me.trvSearch.TabIndex = 15
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "Search"
        Me.TreeListColumn2.FieldName = "SaveSearch"
        Me.TreeListColumn2.MinWidth = 63
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.VisibleIndex = 0
        '
        'imgFolder
        '
        Me.imgFolder.ImageStream = CType(resources.GetObject("imgFolder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFolder.TransparentColor = System.Drawing.Color.Transparent
        Me.imgFolder.Images.SetKeyName(0, "")
        Me.imgFolder.Images.SetKeyName(1, "")
        Me.imgFolder.Images.SetKeyName(2, "")
        Me.imgFolder.Images.SetKeyName(3, "")
        Me.imgFolder.Images.SetKeyName(4, "")
        Me.imgFolder.Images.SetKeyName(5, "")
        Me.imgFolder.Images.SetKeyName(6, "")
        Me.imgFolder.Images.SetKeyName(7, "")
        Me.imgFolder.Images.SetKeyName(8, "")
        Me.imgFolder.Images.SetKeyName(9, "")
        Me.imgFolder.Images.SetKeyName(10, "")
        Me.imgFolder.Images.SetKeyName(11, "")
        Me.imgFolder.Images.SetKeyName(12, "")
        Me.imgFolder.Images.SetKeyName(13, "")
        Me.imgFolder.Images.SetKeyName(14, "")
        Me.imgFolder.Images.SetKeyName(15, "")
        Me.imgFolder.Images.SetKeyName(16, "")
        Me.imgFolder.Images.SetKeyName(17, "")
        Me.imgFolder.Images.SetKeyName(18, "")
        Me.imgFolder.Images.SetKeyName(19, "")
        Me.imgFolder.Images.SetKeyName(20, "")
        Me.imgFolder.Images.SetKeyName(21, "")
        Me.imgFolder.Images.SetKeyName(22, "")
        Me.imgFolder.Images.SetKeyName(23, "")
        Me.imgFolder.Images.SetKeyName(24, "")
        '
        'trvTask
        '
        Me.trvTask.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1})
        Me.trvTask.CustomizationFormBounds = New System.Drawing.Rectangle(520, 413, 208, 154)
        Me.trvTask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvTask.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trvTask.Location = New System.Drawing.Point(0, 0)
        Me.trvTask.Name = "trvTask"
        Me.trvTask.BeginUnboundLoad()
        Me.trvTask.AppendNode(New Object() {"Current Tasks"}, -1, 8, 8, -1)
        Me.trvTask.AppendNode(New Object() {"Filed Tasks"}, -1, 9, 9, -1)
        Me.trvTask.EndUnboundLoad()
        Me.trvTask.OptionsMenu.EnableColumnMenu = False
        Me.trvTask.OptionsMenu.EnableFooterMenu = False
        Me.trvTask.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.trvTask.OptionsView.ShowHorzLines = False
        Me.trvTask.OptionsView.ShowIndentAsRowStyle = True
        Me.trvTask.OptionsView.ShowIndicator = False
        Me.trvTask.OptionsView.ShowVertLines = False
        Me.trvTask.RowHeight = 50
        Me.trvTask.SelectImageList = Me.imlTaskActions
        Me.trvTask.Size = New System.Drawing.Size(200, 584)
        Me.trvTask.TabIndex = 14
        Me.trvTask.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.Percent50
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeListColumn1.AppearanceCell.Options.UseFont = True
        Me.TreeListColumn1.Caption = "Tasks"
        Me.TreeListColumn1.FieldName = "Tasks"
        Me.TreeListColumn1.ImageAlignment = System.Drawing.StringAlignment.Center
        Me.TreeListColumn1.MinWidth = 57
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn1.Width = 129
        '
        'GrpProfile
        '
        Me.GrpProfile.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GrpProfile.AppearanceCaption.Options.UseFont = True
        Me.GrpProfile.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpProfile.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.GrpProfile.AppearanceCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Bottom
        Me.GrpProfile.AppearanceCaption.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.GrpProfile.Controls.Add(Me.PanelControl3)
        Me.GrpProfile.Controls.Add(Me.gdProf)
        Me.GrpProfile.Controls.Add(Me.PanelControl1)
        Me.GrpProfile.Dock = System.Windows.Forms.DockStyle.Right
        Me.GrpProfile.Location = New System.Drawing.Point(832, 0)
        Me.GrpProfile.Name = "GrpProfile"
        Me.GrpProfile.Size = New System.Drawing.Size(144, 584)
        Me.GrpProfile.TabIndex = 24
        Me.GrpProfile.Text = "Profile"
        Me.GrpProfile.Visible = False
        '
        'PanelControl3
        '
        Me.PanelControl3.Controls.Add(Me.Lblx1)
        Me.PanelControl3.Location = New System.Drawing.Point(123, 2)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(18, 17)
        Me.PanelControl3.TabIndex = 28
        Me.PanelControl3.Text = "x"
        '
        'Lblx1
        '
        Me.Lblx1.BackColor = System.Drawing.Color.Transparent
        Me.Lblx1.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblx1.Location = New System.Drawing.Point(1, 0)
        Me.Lblx1.Name = "Lblx1"
        Me.Lblx1.Size = New System.Drawing.Size(15, 16)
        Me.Lblx1.TabIndex = 4
        Me.Lblx1.Text = "x"
        Me.Lblx1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gdProf
        '
        Me.gdProf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gdProf.EmbeddedNavigator.Name = ""
        Me.gdProf.Location = New System.Drawing.Point(2, 21)
        Me.gdProf.MainView = Me.gvProf
        Me.gdProf.Name = "gdProf"
        Me.gdProf.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.memoProfile})
        Me.gdProf.Size = New System.Drawing.Size(140, 369)
        Me.gdProf.TabIndex = 22
        Me.gdProf.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvProf})
        '
        'gvProf
        '
        Me.gvProf.Appearance.EvenRow.BackColor = System.Drawing.Color.White
        Me.gvProf.Appearance.EvenRow.BorderColor = System.Drawing.Color.White
        Me.gvProf.Appearance.EvenRow.Options.UseBackColor = True
        Me.gvProf.Appearance.EvenRow.Options.UseBorderColor = True
        Me.gvProf.Appearance.EvenRow.Options.UseTextOptions = True
        Me.gvProf.Appearance.EvenRow.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gvProf.Appearance.GroupPanel.BorderColor = System.Drawing.Color.Black
        Me.gvProf.Appearance.GroupPanel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.gvProf.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Black
        Me.gvProf.Appearance.GroupPanel.Options.UseBorderColor = True
        Me.gvProf.Appearance.GroupPanel.Options.UseFont = True
        Me.gvProf.Appearance.GroupPanel.Options.UseForeColor = True
        Me.gvProf.Appearance.GroupPanel.Options.UseTextOptions = True
        Me.gvProf.Appearance.GroupPanel.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.gvProf.Appearance.OddRow.BackColor = System.Drawing.Color.LightGray
        Me.gvProf.Appearance.OddRow.BorderColor = System.Drawing.Color.LightGray
        Me.gvProf.Appearance.OddRow.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.gvProf.Appearance.OddRow.ForeColor = System.Drawing.Color.Black
        Me.gvProf.Appearance.OddRow.Options.UseBackColor = True
        Me.gvProf.Appearance.OddRow.Options.UseBorderColor = True
        Me.gvProf.Appearance.OddRow.Options.UseFont = True
        Me.gvProf.Appearance.OddRow.Options.UseForeColor = True
        Me.gvProf.Appearance.SelectedRow.BackColor = System.Drawing.Color.Linen
        Me.gvProf.Appearance.SelectedRow.BorderColor = System.Drawing.Color.Linen
        Me.gvProf.Appearance.SelectedRow.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gvProf.Appearance.SelectedRow.ForeColor = System.Drawing.Color.Black
        Me.gvProf.Appearance.SelectedRow.Options.UseBackColor = True
        Me.gvProf.Appearance.SelectedRow.Options.UseBorderColor = True
        Me.gvProf.Appearance.SelectedRow.Options.UseFont = True
        Me.gvProf.Appearance.SelectedRow.Options.UseForeColor = True
        Me.gvProf.ColumnPanelRowHeight = 10
        Me.gvProf.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvProf.GridControl = Me.gdProf
        Me.gvProf.GroupRowHeight = 10
        Me.gvProf.Name = "gvProf"
        Me.gvProf.OptionsBehavior.Editable = False
        Me.gvProf.OptionsCustomization.AllowGroup = False
        Me.gvProf.OptionsMenu.EnableColumnMenu = False
        Me.gvProf.OptionsMenu.EnableFooterMenu = False
        Me.gvProf.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvProf.OptionsNavigation.UseTabKey = False
        Me.gvProf.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvProf.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gvProf.OptionsView.EnableAppearanceOddRow = True
        Me.gvProf.OptionsView.RowAutoHeight = True
        Me.gvProf.OptionsView.ShowColumnHeaders = False
        Me.gvProf.OptionsView.ShowDetailButtons = False
        Me.gvProf.OptionsView.ShowFilterPanel = False
        Me.gvProf.OptionsView.ShowGroupPanel = False
        Me.gvProf.OptionsView.ShowIndicator = False
        '
        'memoProfile
        '
        Me.memoProfile.Name = "memoProfile"
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.GrpFill)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(2, 390)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(140, 192)
        Me.PanelControl1.TabIndex = 23
        Me.PanelControl1.Text = "PanelControl1"
        Me.PanelControl1.Visible = False
        '
        'GrpFill
        '
        Me.GrpFill.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpFill.AppearanceCaption.Options.UseFont = True
        Me.GrpFill.AppearanceCaption.Options.UseTextOptions = True
        Me.GrpFill.AppearanceCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.GrpFill.AppearanceCaption.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Bottom
        Me.GrpFill.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.GrpFill.Controls.Add(Me.PanelControl4)
        Me.GrpFill.Controls.Add(Me.pnlPrevNext)
        Me.GrpFill.Controls.Add(Me.PanelControl2)
        Me.GrpFill.Controls.Add(Me.picPrev)
        Me.GrpFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpFill.Location = New System.Drawing.Point(0, 0)
        Me.GrpFill.Name = "GrpFill"
        Me.GrpFill.Size = New System.Drawing.Size(140, 192)
        Me.GrpFill.TabIndex = 1
        Me.GrpFill.Text = "Image Preview"
        '
        'PanelControl4
        '
        Me.PanelControl4.Controls.Add(Me.cmdOPenFile)
        Me.PanelControl4.Location = New System.Drawing.Point(104, 0)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.Size = New System.Drawing.Size(17, 17)
        Me.PanelControl4.TabIndex = 29
        Me.PanelControl4.Text = "PanelControl4"
        '
        'cmdOPenFile
        '
        Me.cmdOPenFile.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.cmdOPenFile.Image = CType(resources.GetObject("cmdOPenFile.Image"), System.Drawing.Image)
        Me.cmdOPenFile.ImageAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmdOPenFile.Location = New System.Drawing.Point(0, 2)
        Me.cmdOPenFile.Name = "cmdOPenFile"
        Me.cmdOPenFile.Size = New System.Drawing.Size(16, 16)
        Me.cmdOPenFile.TabIndex = 0
        Me.cmdOPenFile.ToolTip = "View File"
        '
        'pnlPrevNext
        '
        Me.pnlPrevNext.Controls.Add(Me.cmdPrevPg)
        Me.pnlPrevNext.Controls.Add(Me.cmdNextPg)
        Me.pnlPrevNext.Location = New System.Drawing.Point(93, 171)
        Me.pnlPrevNext.Name = "pnlPrevNext"
        Me.pnlPrevNext.Size = New System.Drawing.Size(40, 18)
        Me.pnlPrevNext.TabIndex = 28
        '
        'cmdPrevPg
        '
        Me.cmdPrevPg.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.cmdPrevPg.Image = CType(resources.GetObject("cmdPrevPg.Image"), System.Drawing.Image)
        Me.cmdPrevPg.ImageAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmdPrevPg.Location = New System.Drawing.Point(2, 1)
        Me.cmdPrevPg.Name = "cmdPrevPg"
        Me.cmdPrevPg.Size = New System.Drawing.Size(16, 16)
        Me.cmdPrevPg.TabIndex = 1
        '
        'cmdNextPg
        '
        Me.cmdNextPg.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.cmdNextPg.Image = CType(resources.GetObject("cmdNextPg.Image"), System.Drawing.Image)
        Me.cmdNextPg.ImageAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmdNextPg.Location = New System.Drawing.Point(22, 1)
        Me.cmdNextPg.Name = "cmdNextPg"
        Me.cmdNextPg.Size = New System.Drawing.Size(16, 16)
        Me.cmdNextPg.TabIndex = 0
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.Label1)
        Me.PanelControl2.Location = New System.Drawing.Point(120, 2)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(18, 17)
        Me.PanelControl2.TabIndex = 27
        Me.PanelControl2.Text = "x"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "x"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picPrev
        '
        Me.picPrev.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picPrev.EditValue = resources.GetObject("picPrev.EditValue")
        Me.picPrev.Location = New System.Drawing.Point(2, 21)
        Me.picPrev.Name = "picPrev"
        Me.picPrev.Properties.AllowFocused = False
        Me.picPrev.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.picPrev.Properties.Appearance.Options.UseForeColor = True
        Me.picPrev.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picPrev.Properties.NullText = "     Preview not available"
        Me.picPrev.Properties.ShowMenu = False
        Me.picPrev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPrev.Size = New System.Drawing.Size(136, 169)
        Me.picPrev.TabIndex = 0
        '
        'PopupTreeList
        '
        Me.PopupTreeList.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miPopupNewTab), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_NewCabFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_BurnCD), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_AddDocs), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_Scan), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_SentTo), New DevExpress.XtraBars.LinkPersistInfo(Me.miSearch, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Cut, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Copy), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Paste), New DevExpress.XtraBars.LinkPersistInfo(Me.miPop_Delete, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Rename), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopupRefresh), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopup_Property, True)})
        Me.PopupTreeList.Manager = Me.BarMain
        Me.PopupTreeList.Name = "PopupTreeList"
        '
        'PopupSystemTray
        '
        Me.PopupSystemTray.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miOpenSystemTray), New DevExpress.XtraBars.LinkPersistInfo(Me.miOption, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miMelranexHelp, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miMelranexAbout), New DevExpress.XtraBars.LinkPersistInfo(Me.miCloseSystemTray, True)})
        Me.PopupSystemTray.Manager = Me.BarMain
        Me.PopupSystemTray.Name = "PopupSystemTray"
        '
        'PopupGridFileFolder
        '
        Me.PopupGridFileFolder.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_Open), New DevExpress.XtraBars.LinkPersistInfo(Me.btnOpenwith), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_NewTab), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popCheckin), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_PopCheckinOut), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_UndoCheckout), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popAddDocs, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_Scan), New DevExpress.XtraBars.LinkPersistInfo(Me.btnAddpages), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_BurnCD), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popsendto), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_Search, True), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_btnCut, True), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_btnCopy), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_btnPaste), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_popDelFileFolder, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_Rename), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_btnShowaudit), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_btnShowVersion), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGV_Property, True)})
        Me.PopupGridFileFolder.Manager = Me.BarMain
        Me.PopupGridFileFolder.Name = "PopupGridFileFolder"
        '
        'imlTaskAttributes
        '
        Me.imlTaskAttributes.ImageStream = CType(resources.GetObject("imlTaskAttributes.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTaskAttributes.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTaskAttributes.Images.SetKeyName(0, "")
        Me.imlTaskAttributes.Images.SetKeyName(1, "")
        Me.imlTaskAttributes.Images.SetKeyName(2, "")
        Me.imlTaskAttributes.Images.SetKeyName(3, "")
        Me.imlTaskAttributes.Images.SetKeyName(4, "")
        Me.imlTaskAttributes.Images.SetKeyName(5, "")
        '
        'popupTask
        '
        Me.popupTask.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miNewTask), New DevExpress.XtraBars.LinkPersistInfo(Me.miEditTask), New DevExpress.XtraBars.LinkPersistInfo(Me.miDeleteTask), New DevExpress.XtraBars.LinkPersistInfo(Me.miPriority), New DevExpress.XtraBars.LinkPersistInfo(Me.miMarkDone), New DevExpress.XtraBars.LinkPersistInfo(Me.miFileTask)})
        Me.popupTask.Manager = Me.BarMain
        Me.popupTask.Name = "popupTask"
        '
        'PopupGridBlankArea
        '
        Me.PopupGridBlankArea.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGVB_NewCabinet), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGVB_AddDocs, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopupGVB_Scan), New DevExpress.XtraBars.LinkPersistInfo(Me.BarSubArrangeIcon, True), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGVB_Refresh), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopupGVB_Paste, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopupGVB_Customise, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miPopupGVB_CloseTab, True)})
        Me.PopupGridBlankArea.Manager = Me.BarMain
        Me.PopupGridBlankArea.Name = "PopupGridBlankArea"
        '
        'PopupTabPage
        '
        Me.PopupTabPage.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mi_NewTab), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_Refresh, True), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_CloseAll), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_CloseTab, True)})
        Me.PopupTabPage.Manager = Me.BarMain
        Me.PopupTabPage.Name = "PopupTabPage"
        '
        'tmrReminder
        '
        Me.tmrReminder.Interval = 60000
        '
        'tmrCheckNewTasks
        '
        Me.tmrCheckNewTasks.Interval = 60000
        '
        'popupDocuments
        '
        Me.popupDocuments.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miOpen), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckOut), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckIn), New DevExpress.XtraBars.LinkPersistInfo(Me.miRequestCheckIn)})
        Me.popupDocuments.Manager = Me.BarMain
        Me.popupDocuments.Name = "popupDocuments"
        '
        'imgUpdoico
        '
        Me.imgUpdoico.ImageStream = CType(resources.GetObject("imgUpdoico.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUpdoico.TransparentColor = System.Drawing.Color.Transparent
        Me.imgUpdoico.Images.SetKeyName(0, "")
        Me.imgUpdoico.Images.SetKeyName(1, "")
        Me.imgUpdoico.Images.SetKeyName(2, "")
        Me.imgUpdoico.Images.SetKeyName(3, "")
        Me.imgUpdoico.Images.SetKeyName(4, "")
        Me.imgUpdoico.Images.SetKeyName(5, "")
        '
        'PopupSearch
        '
        Me.PopupSearch.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miOpen_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckout_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miCheckin_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miUndoCheckout_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miBurn_Search, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miSubSendto_Search), New DevExpress.XtraBars.LinkPersistInfo(Me.miDelete_Search, True), New DevExpress.XtraBars.LinkPersistInfo(Me.miProperty_Search, True)})
        Me.PopupSearch.Manager = Me.BarMain
        Me.PopupSearch.Name = "PopupSearch"
        '
        'SvPopTree
        '
        Me.SvPopTree.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.misvNew, True), New DevExpress.XtraBars.LinkPersistInfo(Me.misvEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.misvDelete), New DevExpress.XtraBars.LinkPersistInfo(Me.misvRefresh, True), New DevExpress.XtraBars.LinkPersistInfo(Me.misvCloseSV)})
        Me.SvPopTree.Manager = Me.BarMain
        Me.SvPopTree.Name = "SvPopTree"
        '
        'imgSafeVault
        '
        Me.imgSafeVault.ImageStream = CType(resources.GetObject("imgSafeVault.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSafeVault.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSafeVault.Images.SetKeyName(0, "")
        Me.imgSafeVault.Images.SetKeyName(1, "")
        Me.imgSafeVault.Images.SetKeyName(2, "")
        Me.imgSafeVault.Images.SetKeyName(3, "")
        Me.imgSafeVault.Images.SetKeyName(4, "")
        '
        'tmrCursorTrack
        '
        Me.tmrCursorTrack.Interval = 1
        '
        'popupPrint
        '
        Me.popupPrint.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.misvprint1), New DevExpress.XtraBars.LinkPersistInfo(Me.misvprintall1)})
        Me.popupPrint.Manager = Me.BarMain
        Me.popupPrint.Name = "popupPrint"
        '
        'svPopupGrid
        '
        Me.svPopupGrid.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.misvgdOpen, True), New DevExpress.XtraBars.LinkPersistInfo(Me.misvgdEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.misvgdDelete), New DevExpress.XtraBars.LinkPersistInfo(Me.misvgdRefresh, True)})
        Me.svPopupGrid.Manager = Me.BarMain
        Me.svPopupGrid.Name = "svPopupGrid"
        '
        'BarbtnPrint
        '
        Me.BarbtnPrint.Caption = "Print"
        Me.BarbtnPrint.Id = 288
        Me.BarbtnPrint.Name = "BarbtnPrint"
        '
        'imglstThumbnail
        '
        Me.imglstThumbnail.ImageSize = New System.Drawing.Size(28, 28)
        Me.imglstThumbnail.ImageStream = CType(resources.GetObject("imglstThumbnail.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'AxMAPISession1
        '
        Me.AxMAPISession1.Enabled = True
        Me.AxMAPISession1.Location = New System.Drawing.Point(505, 327)
        Me.AxMAPISession1.Name = "AxMAPISession1"
        Me.AxMAPISession1.OcxState = CType(resources.GetObject("AxMAPISession1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMAPISession1.Size = New System.Drawing.Size(38, 38)
        Me.AxMAPISession1.TabIndex = 14
        '
        'AxMAPIMessages1
        '
        Me.AxMAPIMessages1.Enabled = True
        Me.AxMAPIMessages1.Location = New System.Drawing.Point(433, 327)
        Me.AxMAPIMessages1.Name = "AxMAPIMessages1"
        Me.AxMAPIMessages1.OcxState = CType(resources.GetObject("AxMAPIMessages1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMAPIMessages1.Size = New System.Drawing.Size(38, 38)
        Me.AxMAPIMessages1.TabIndex = 13
        '
        'frmMain
        '
        Me.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(976, 693)
        Me.Controls.Add(Me.AxMAPISession1)
        Me.Controls.Add(Me.AxMAPIMessages1)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Melranex"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.BarMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.detDocManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.docPnlDet.ResumeLayout(False)
        Me.DockPanel1_Container.ResumeLayout(False)
        CType(Me.gdProf1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvProf1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        CType(Me.tabcMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTree.ResumeLayout(False)
        CType(Me.gbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSearch.ResumeLayout(False)
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbxSaveSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvExplorer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvTask, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpProfile.ResumeLayout(False)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.gdProf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvProf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.memoProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.GrpFill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpFill.ResumeLayout(False)
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl4.ResumeLayout(False)
        Me.pnlPrevNext.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.picPrev.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupSystemTray, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupGridFileFolder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupTask, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupGridBlankArea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupTabPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SvPopTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.svPopupGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imglstThumbnail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxMAPISession1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxMAPIMessages1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
