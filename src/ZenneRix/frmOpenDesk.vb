' Partial piece of a DevExpress XtraForm that declares the form's state and controls, builds it
' through InitializeComponent and releases it in Dispose. Its fields hold tree-list node
' references, Boolean flags, string values, an image list, an icon helper and a path array, all at
' form level so every member of the class can use them. The WithEvents declarations cover a bar
' manager with its four dock controls and bars, bar and popup-menu buttons, combo, text and
' popup-container editor repositories, two tree lists with columns, a list view, an image list
' box, a label and three simple buttons.
Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Initialization"

    ''' <summary>
    ''' Public and starting as True, so code outside the form can read or clear it before the form
    ''' is used.
    ''' </summary>
    Public blndra As Boolean = True
    Private blnfloppy As Boolean
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public tempnode1 As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public anode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public node1 As DevExpress.XtraTreeList.Nodes.TreeListNode, strnamepath As String
    Public blnfocus As Boolean

    ''' <summary>
    ''' Created together with the form, so it is never Nothing when members of the form run.
    ''' </summary>
    Public folImagelist As New ImageList
    Private strdfid As String, strdfname As String
    Private strdrname As String
    Private blnflgnew As Boolean
    ''' <summary>
    ''' Both start at -1, below any zero-based position, so no item index is held until code assigns
    ''' one.
    ''' </summary>
    Dim idx As Short = -1
    Dim nidx As Int32 = -1
    ''' <summary>
    ''' Icon helper created once per form and reused by its members.
    ''' </summary>
    Dim objmyimg As New clsGetIcon
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until code assigns it.
    ''' </summary>
    Public strPath() As String
    Dim strnew As String
    ''' <summary>
    ''' One declaration for three flags and two list-view items; the items stay Nothing until
    ''' assigned.
    ''' </summary>
    Private blnmc, blnmn, blnmc2 As Boolean, listitem2, listitem3 As System.Windows.Forms.ListViewItem
    Dim gridList As ArrayList
    ''' <summary>
    ''' Set to Nothing explicitly, so a check against Nothing holds before any node has been stored.
    ''' </summary>
    Dim prvnode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing
    Private m_SortingColumn As System.Windows.Forms.ColumnHeader
    Dim ndMyComp, ndMyDoc, ndMyNetwork As DevExpress.XtraTreeList.Nodes.TreeListNode
    Dim DefaultLocation As String

#End Region

    ''' <summary>
    ''' Sets up the designer layout; the WithEvents control fields get their objects there, so this
    ''' call comes first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing, so it is checked first, and it is only freed on an
        ' explicit dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on every path, so the base form releases its own resources even when there is no
        ' container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The four dock controls are the edges of the form where BarManager1 can dock its bars.
    ''' </summary>
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarEditItem1 As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents BarMdiChildrenListItem1 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents BarMdiChildrenListItem3 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents BarMdiChildrenListItem4 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents RepositoryItemPopupContainerEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    ''' <summary>
    ''' WithEvents lets the form handle these items' events through Handles clauses.
    ''' </summary>
    Friend WithEvents barView As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popList As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popDetails As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popLicons As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popSicons As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barUp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents treelist As DevExpress.XtraTreeList.TreeList
    Friend WithEvents RepositoryItemPopupContainerEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents trvFold As DevExpress.XtraTreeList.TreeList
    Friend WithEvents trvDrawCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvIdCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents BarOpen As DevExpress.XtraBars.Bar
    Friend WithEvents lvdrfl As System.Windows.Forms.ListView
    Friend WithEvents lbxctrl As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents barNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents trvDrid As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents barcmbItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbSelectOpen As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents barbtnEmpty As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents barbtnHome As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnHome As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton

End Class
