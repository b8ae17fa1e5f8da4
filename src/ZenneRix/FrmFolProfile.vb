' Declares the state and controls of a DevExpress XtraForm that works on a path and name given at
' construction, with Firebird data objects and a tabbed set of grids, checkboxes, labels and image
' lists. The main constructor stores its arguments in fields before InitializeComponent runs, so
' those fields already hold values once the controls exist. The parameterless constructor only
' builds the controls and leaves every such field at its default. Dispose releases the components
' container and then hands off to the base form.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports System.IO

Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Dec"
    '***********************************VARIABLES
    Public strTag As String
    Public strpath As String
    ''' <summary>
    ''' Created along with the form and named "PROPERTY"; it holds no columns or rows until other
    ''' code adds them.
    ''' </summary>
    Private profTable As New DataTable("PROPERTY")
    Private profCol As DataColumn
    Private myDataRow As DataRow
    Public strflname As String
    Private strOrgProfile As String 'to check profile name.
    Private strParentpath As String
    ''' <summary>
    ''' Both flags start True, unlike the other Boolean fields here, which start False.
    ''' </summary>
    Private blnedit As Boolean = True ' for geneal
    Private blnpop As Boolean = True
    Private intpfid As Integer
    Private intpfid1 As Integer
    Private cmbTemp As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Private cmbtemp2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim strnamepath As String
    ''' <summary>
    ''' WithEvents lets methods declared with Handles receive this repository editor's events.
    ''' </summary>
    Friend WithEvents dtpTemp As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Private spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Dim position As New Point
    Dim ds As New DataSet
    Dim dbAdapter As FbDataAdapter
    Friend WithEvents lkuptemp As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Dim SetNode As TreeListNode
    'Before audit chk
    Dim bolauditCheck As Boolean
    'Audit Chk Finish

    ' Vars related to edit  file profile 
    Private intindex As Short
    Dim bolprof As Boolean
    Dim strext As String
    Dim inthandle As Short
    Dim blnhandle As Boolean
    Dim strFName As String
    Private dtIdxRow As DataRow
    Dim lblmod As New Label
    Dim lblacd As New Label
    Private blndate As Boolean
    Dim bolfocus As Boolean = False
    ' *****************End Vars**************************

    Friend WithEvents cmbtemp3 As DevExpress.XtraEditors.ComboBoxEdit
    Private blnChangeIcon As Boolean = False
    ''' <summary>
    ''' The same path goes into both strpath and strParentpath, so later code can change strpath and
    ''' still read the starting path from strParentpath. Index and name are copied as given, with no
    ''' checks.
    ''' </summary>
    Public Sub New(ByVal strpath1 As String, ByVal strname As String, ByVal index As Short, Optional ByVal myDataRow As DataRow = Nothing, Optional ByVal SNode As TreeListNode = Nothing)
        MyBase.New()

        Try
            strpath = strpath1
            strParentpath = strpath1
            strnamepath = strname
            intindex = index
            ' The parameter shares its name with the field myDataRow, so this test reads the
            ' argument and the field stays Nothing. dtIdxRow is set only when a row is passed,
            ' otherwise it remains Nothing.
            If Not myDataRow Is Nothing Then
                dtIdxRow = myDataRow
            End If
            ' SNode is optional, so SetNode can be Nothing, and code that reads it must allow for
            ' that.
            Me.SetNode = SNode 'set the treelist node
            Me.InitializeComponent()

        Catch ex As Exception
            ' Any exception, including one thrown by InitializeComponent, is shown in a message
            ' box and not rethrown. The caller then gets a form that may be only partly built.
            MsgBox(ex.ToString)
        End Try

    End Sub
    ' For Default parameter like edit files
    Public Sub New()
        ' Here strpath, strnamepath, intindex, dtIdxRow and SetNode keep their defaults: Nothing
        ' for strings, objects and the row and node, and 0 for the Short.
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#End Region
#Region "frmFolProfile_Load"

    ''' <summary>
    ''' Fields declared with Dim at class level are Private. These hold a Firebird command, datasets
    ''' and a transaction that stay on the form between calls, not locals of one method.
    ''' </summary>
    Dim fbcmdGroup As FbCommand
    Dim dsFileright As DataSet
    Dim dsOwner As New DataSet
    ''' <summary>
    ''' Named "Fileright" and, like profTable, empty until other code fills it.
    ''' </summary>
    Dim dtRight As New DataTable("Fileright")
    Dim dsUser As New DataSet
    Dim tableName As String

    Dim fileFolderid As String
    Dim bolcheck As Boolean
    Dim bolGenaral, bolProfile, bolSecurity As Boolean
    ''' <summary>
    ''' bolAudit starts False and strSql starts as an empty string. The other flags and strings in
    ''' this block keep their defaults.
    ''' </summary>
    Dim bolAudit As Boolean = False
    Dim stroid As String
    Dim myTrans As FbTransaction
    Dim strSql As String = ""

    Private blnExit As Boolean
#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when the call comes from Dispose() and not from finalization.
        ' Only in that case are the managed components released.
        If disposing Then
            ' components stays Nothing when no designer component needed a container, so the check
            ' avoids a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False, so the form's own handles are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Every control below is declared WithEvents so that handlers with Handles clauses bind to
    ''' whichever instance is assigned to the field.
    ''' </summary>
    Friend WithEvents tabctrlPref As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabpageProfile As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents deffield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tabpageAudit As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabpageGen As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblContain As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblbyte As System.Windows.Forms.Label
    Friend WithEvents lblFileFol As System.Windows.Forms.Label
    Friend WithEvents lblCrt As System.Windows.Forms.Label
    Friend WithEvents lblCreate As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents dgridProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents dgridviewprof As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lblFolProf As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpFdprofile As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpFlProfile As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents txtDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents GridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents tabGroup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabUser As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents btnApply As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblline3 As System.Windows.Forms.Label
    Friend WithEvents lblline2 As System.Windows.Forms.Label
    Friend WithEvents lblline1 As System.Windows.Forms.Label
    Friend WithEvents chkSubsettings As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents pictFolfil As System.Windows.Forms.PictureBox
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ChkAudit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkVersion As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkScanned As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkView As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRestore As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRename As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkPerDeleted As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkProfile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMoved2Trash As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCheckedout As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMove As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCopy As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCheckedin As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAdd As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAll As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkApfol As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents imgUser As System.Windows.Forms.ImageList
    Friend WithEvents cmbIcon As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents imglist As System.Windows.Forms.ImageList
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents imglist2 As System.Windows.Forms.ImageList
    Friend WithEvents lbldescr As System.Windows.Forms.Label
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescr1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDescr As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtVer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents pictFol As System.Windows.Forms.PictureBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
