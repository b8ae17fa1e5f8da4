' Holds the state of the main DevExpress XtraForm: bars, popup menus, grids, tree lists, labels
' and panels, plus class-level fields for tab, drag-drop, rename and search tracking. Controls
' declared WithEvents can be tied to handlers through Handles clauses, so renaming such a field
' means renaming it in each Handles clause that names it. Public fields can be read and written by
' any code holding a frmMain reference, so they behave as shared state rather than private
' details. Two user32 functions are imported for reading the cursor position and system metrics.
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "               Variable Declarations                      "

#Region "tabpage"
    ''' <summary>
    ''' Short caps the count at 32,767; with VB's default integer overflow checking, incrementing
    ''' past that throws OverflowException instead of wrapping.
    ''' </summary>
    Public tabPageCount As Short
    Public intRenameRowHandle As Integer
    Public strModule As String
#End Region

    ''' <summary>
    ''' Plain Public field, not WithEvents, so storing a grid view here hooks none of its events;
    ''' cvActiveView just below behaves differently.
    ''' </summary>
    Public gvActiveView As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Declared WithEvents, so assigning a new CardView detaches any Handles-bound handlers from
    ''' the old view and attaches them to the new one; assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents cvActiveView As DevExpress.XtraGrid.Views.Card.CardView
    Dim objExplorerFill As clsExplorerGridFill
    ''' <summary>
    ''' Separate from preNode further down despite the near-identical name; the two fields are
    ''' independent and must not be swapped when editing.
    ''' </summary>
    Public prevNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Dim fobjSearch As frmSearch
    Public dtPP As DataTable
    Public RowSearch As DataRow
    Public strTaskId As String
    Public cutCopyFlag As String
    Dim objExplorer As clsExplorer
    ''' <summary>
    ''' A Date field starts as Date.MinValue (1 January, year 1) until assigned, so any elapsed-time
    ''' calculation before the first assignment yields a very large span.
    ''' </summary>
    Private timeLastTimerReminderTick As Date
    Dim strDestination As String
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until a ReDim or assignment; reading Length
    ''' or indexing it first throws NullReferenceException.
    ''' </summary>
    Dim strEmpFldTemp() As String
    ''' <summary>
    ''' Short, like tabPageCount, so counts above 32,767 overflow.
    ''' </summary>
    Dim intCountFld As Short
    Public SafeInfoNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' Boolean fields start as False, so this and the other flags read as unset until code assigns
    ''' them.
    ''' </summary>
    Public blnThread As Boolean

    Public strOldName As String
#End Region

    Dim tempnode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Dim colNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Dim gridthumb As DevExpress.XtraGrid.GridControl
    Friend WithEvents dtptemp As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Public strnodename As String
    Public strEmpFldParentTag As String
    Public blnSearchTreeGrid As Boolean
    Public blnChkoutFileOpen As Boolean
    Private strCopyPath As String
    Private blnButtonClick As Boolean

#Region "flag"
    ''' <summary>
    ''' Drag-drop and drag-copy are two independent Booleans, so both can be True at once; nothing
    ''' in the declarations keeps them exclusive.
    ''' </summary>
    Public blnFlagDragDrop As Boolean
    Public blnFlagDragCopy As Boolean
#End Region


    Public blnFlagGridDrag As Boolean
    Public parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public refreshNode As DevExpress.XtraTreeList.Nodes.TreeListNode

    Public preNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public blnExit As Boolean
    Public blnRenaming As Boolean
    ''' <summary>
    ''' maxwidth is Short while fixmaxwidth is Integer; copying a fixmaxwidth value above 32,767
    ''' into maxwidth throws OverflowException under default checking.
    ''' </summary>
    Dim maxwidth As Short
    Dim fixmaxwidth As Integer

    ''' <summary>
    ''' Value of the standard Windows close message (0x0010), typed Short; the explicit 16S suffix
    ''' keeps the literal Short instead of Integer.
    ''' </summary>
    Public Const WM_CLOSE As Short = 16S

#Region "work around "
    ''' <summary>
    ''' WithEvents bar item declared apart from the main item list, so any handler bound through
    ''' Handles btnRep depends on this field keeping its name.
    ''' </summary>
    Friend WithEvents btnRep As DevExpress.XtraBars.BarButtonItem
#End Region

    Public pic As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Dim point As POINTAPI
    Dim sWidth As Integer
    Dim fOpacity As Double

    ''' <summary>
    ''' WithEvents wrappers around ActiveX MAPI controls; they can be created only where the
    ''' matching COM control is registered, otherwise form construction fails.
    ''' </summary>
    Friend WithEvents AxMAPISession1 As AxMSMAPI.AxMAPISession
    Friend WithEvents AxMAPIMessages1 As AxMSMAPI.AxMAPIMessages

#Region "Skin Controls"
#End Region
    '------------- ADDITION ( ImagE ) 4/19/11 --------------------
    Friend WithEvents btnObject As DevExpress.XtraBars.BarButtonItem

    '------------ END -------------------------------------------------------

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' BarManager that owns the bars and the four dock controls declared next, which are the
    ''' regions along each form edge where bars can dock.
    ''' </summary>
    Friend WithEvents BarMain As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents miNewCabinet As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miNewFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarBtnDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miTreelistDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miGridviewDelete As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' Status bar, menu bar and toolbar are each separate Bar objects under BarMain.
    ''' </summary>
    Friend WithEvents BarStatusbar As DevExpress.XtraBars.Bar
    Friend WithEvents pnlMain As DevExpress.XtraEditors.PanelControl
    Friend WithEvents trvColName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvColPath As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents miPop_Delete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_AddDocs As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarMenu As DevExpress.XtraBars.Bar
    Friend WithEvents PopupTreeList As DevExpress.XtraBars.PopupMenu
    Friend WithEvents miPopupNewTab As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvSearch As DevExpress.XtraTreeList.TreeList
    Friend WithEvents PopupGridFileFolder As DevExpress.XtraBars.PopupMenu
    Friend WithEvents mi_popDelFileFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnShowAudit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopupProfile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imgFolder As System.Windows.Forms.ImageList
    Friend WithEvents tlbMain As DevExpress.XtraBars.Bar
    Friend WithEvents pnlTree As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SplitterControl1 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents LblOtherInformation As System.Windows.Forms.Label
    Friend WithEvents lblAccsed As System.Windows.Forms.Label
    Friend WithEvents lblCout As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblOwner As System.Windows.Forms.Label
    Friend WithEvents lblAcc As System.Windows.Forms.Label
    Friend WithEvents lblOut As System.Windows.Forms.Label
    Friend WithEvents lblVer As System.Windows.Forms.Label
    Friend WithEvents lblOwn As System.Windows.Forms.Label
    Friend WithEvents miCheckout_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miCheckin_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miSendto_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miEmail_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miFolder_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miBurn_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miUndoCheckout_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents lblProf As System.Windows.Forms.Label
    Friend WithEvents gvProf1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SplitterControl2 As DevExpress.XtraEditors.SplitterControl
    Friend WithEvents gdProf1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GrpProfile As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gdProf As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvProf As DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' BarCheckItem rather than BarButtonItem, so it keeps a checked state between clicks, as do
    ''' btnProfilePanel and btnPrevImg.
    ''' </summary>
    Friend WithEvents miLocComp As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents miArrangeIcon As DevExpress.XtraBars.BarSubItem
    Friend WithEvents PopupGridBlankArea As DevExpress.XtraBars.PopupMenu
    Friend WithEvents memoProfile As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents SvPopTree As DevExpress.XtraBars.PopupMenu
    Friend WithEvents misvNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvEdit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miGridPrint As DevExpress.XtraBars.BarButtonItem
    ''' <summary>
    ''' System.Windows.Forms.Timer raises Tick on the UI thread, so its handlers can touch form
    ''' controls directly without Invoke.
    ''' </summary>
    Friend WithEvents tmrCursorTrack As System.Windows.Forms.Timer
    Friend WithEvents misvPrintAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miscSinglePrint As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvPrint As DevExpress.XtraBars.BarSubItem
    Friend WithEvents popupPrint As DevExpress.XtraBars.PopupMenu
    Friend WithEvents misvprint1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvprintall1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents svPopupGrid As DevExpress.XtraBars.PopupMenu
    Friend WithEvents misvgdOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvgdNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvgdEdit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvgdDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents misvgdRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PopupSystemTray As DevExpress.XtraBars.PopupMenu
    Friend WithEvents miOpenSystemTray As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miOption As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miDesktopTask As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miMelranexHelp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miMelranexAbout As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miCloseSystemTray As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miSearch As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarbutSep2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents picPrev As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents btnProfile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarbtnPrint As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnReports As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubPreviewImage As DevExpress.XtraBars.BarSubItem
    Friend WithEvents btnProfilePanel As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents btnPrevImg As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents GrpFill As DevExpress.XtraEditors.GroupControl
    Friend WithEvents miBakupRestore As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miCheckupdate As DevExpress.XtraBars.BarButtonItem

    ''' <summary>
    ''' Fields declared with Dim at class level are Private to frmMain, unlike the Public fields
    ''' above.
    ''' </summary>
    Dim objTrvFill As clsTreeviewMain
    Dim blnSVFlag As Boolean
    Dim fobjPref As frmPref
    Dim objFrmAbout As frmAbout
    Dim blnException As Boolean
    Dim blnPastDone As Boolean
    Dim dtFolder As DataTable
    Dim dtContainer As DataTable
    Dim DocFolderPath As String
    Dim blnExport As Boolean

    ''' <summary>
    ''' Win32 GetCursorPos reports the cursor's screen position through its point argument and
    ''' returns nonzero on success, zero on failure.
    ''' </summary>
    Private Declare Function GetCursorPos Lib "user32" (ByVal lpPoint As POINTAPI) As Integer
    ''' <summary>
    ''' Win32 GetSystemMetrics returns the metric selected by nIndex, or zero when the index is not
    ''' recognised.
    ''' </summary>
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

End Class 'frmMain
