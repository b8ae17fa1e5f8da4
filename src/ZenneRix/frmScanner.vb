' Holds the construction, disposal and per-instance state of a DevExpress scanning form. The
' parameterised constructor records where output is saved, whether pages are appended, and the
' full parent ID path; from that path it derives the last segment as strPTag. The Friend
' WithEvents fields are the form's designer controls. The private fields carry scan settings
' (mode, quality, paper size, brightness, contrast, threshold, duplex, deskew, blank-page
' skipping), DataSets, Firebird commands, native image handles and file details, which the form's
' other members share.
Imports ZenneRix.ClsDatabase
Imports ZenneRix.clstask
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors.Repository
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Component Designer Generated Code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' strFullId and strSaveToPath must not be Nothing, because Trim and ToString are called on
    ''' them before any check. The save path is trimmed before it is stored, so leading or trailing
    ''' spaces never reach strSaveto.
    ''' </summary>
    Public Sub New(ByVal strFullId As String, ByVal strSaveToPath As String, ByVal apndFlg As Boolean)
        MyBase.New()
        'This call is required by the Windows Form Designer.

        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        strSaveto = strSaveToPath.Trim()
        blnApndflg = apndFlg

        ' The untouched full path is kept in strFullParentIDPath, while strPTag keeps only its
        ' last segment.
        strFullParentIDPath = strFullId.ToString()

        ' InStr gives a 1-based position, or 0 when there is no backslash, and a nonzero result
        ' counts as True. For "Root\Sub\Leaf", LastIndexOf returns 8, so Substring starts at 9 and
        ' yields "Leaf". A path ending in a backslash, such as "Root\", yields an empty strPTag.
        If InStr(strFullId.ToString(), "\") Then
            strPTag = strFullId.ToString.Substring(strFullId.ToString.LastIndexOf("\") + 1)
        Else
            ' With no backslash, the whole ID becomes the tag, so "Leaf" stays "Leaf".
            strPTag = strFullId
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer container is released only on an explicit Dispose (disposing True), not
        ' during finalisation. The base class is always called, so the form's own handles are
        ' freed either way.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer-created controls; WithEvents lets the form's handlers bind to their events through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents pnlpicbox As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pbxImagePreview As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents cmdScan As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barstatus As DevExpress.XtraBars.Bar
    Friend WithEvents pnlfileinfo As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpProfile As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpScanner As DevExpress.XtraEditors.GroupControl
    Friend WithEvents grpOptions As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkApndToFile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkNewFile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents lblSaveTo As System.Windows.Forms.Label
    Friend WithEvents lblselscan As System.Windows.Forms.Label
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents lblFileFormat As System.Windows.Forms.Label
    Friend WithEvents lblPapersize As System.Windows.Forms.Label
    Friend WithEvents lblQuality As System.Windows.Forms.Label
    Friend WithEvents lblscanmode As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbScanMode As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents chkscanUI As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lnkChngScanner As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents txtFlname As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdsaveto As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents cmdFlName As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents chkMakeNewFile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMultiplePage As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents spnNoOfPages As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblpages As System.Windows.Forms.Label
    Friend WithEvents lnkAdvSetting As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents gdprofile As DevExpress.XtraGrid.GridControl

#End Region
    ''' <summary>
    ''' Reference to the advanced scan settings form, which is Nothing until assigned.
    ''' </summary>
    Private objfrmAdvancedSettings As frmAdvancedScanSettings
    ''' <summary>
    ''' Mode, quality, paper size and file format start as empty strings rather than Nothing, so
    ''' string comparisons on them do not meet a null first.
    ''' </summary>
    Private strMode As String = ""
    Private strQuality As String = ""
    Private strPaperSize As String = ""
    Private strFileFormat As String = ""
    Private strflnm As String
    Private intLoop As Integer
    Private strfladrs As String
    Private bthumbnail As Byte()
    ''' <summary>
    ''' Starts True, so a first-page state is in place before any scan runs.
    ''' </summary>
    Private blnfstpg As Boolean = True
    Private strSaveto As String
    Private blnChkDuplex As Boolean
    Private intBrightness As Integer
    Private intContrast As Integer
    Private intThreshold As Integer
    Private blnDuplex As Boolean
    Private blnChkDeskew As Boolean
    Private blnchkSkipBlnkPg As Boolean
    Private blnBlnkPg As Boolean = False
    Private dblInkCoverage As Double
    ''' <summary>
    ''' Starts False and is only set True where a save succeeds.
    ''' </summary>
    Private blnSavedSuccess As Boolean = False
    Private dsfile As New DataSet
    Private dsprofile As New DataSet
    Private fbcomSaveto As FbCommand
    Private ObjFileFolder As clsFileFolder
    Private blnSourceLoaded As Boolean = False
    Private intPaperSize As Integer
    Private strFiletosave As String = ""
    Private intEnaDis As Integer = 0
    ''' <summary>
    ''' Declared as a Short despite the Integer-style prefix, so its range stops at 32767.
    ''' </summary>
    Private intPageCount As Short = 0
    Private blnvarFlg As Boolean = False
    Private intptrScan As Integer
    ''' <summary>
    ''' Native pointer to a device-independent bitmap; IntPtr.Zero until a scan result is stored.
    ''' </summary>
    Private Hdib As System.IntPtr
    Private nScanState As Short
    ''' <summary>
    ''' The result of the last DibWritePage.
    ''' </summary>
    Private WritePageResult As System.IntPtr

    ''' <summary>
    ''' Public and filled by the three-argument constructor with the last segment of the ID path;
    ''' the parameterless constructor leaves it as "".
    ''' </summary>
    Public strPTag As String = ""
    Private strptag_org As String = ""
    Private strFilename As String = ""
    Private intPageNo As Integer = 0
    Private blnApndflg As Boolean

    Private strFlNamePath As String
    Private strFlNamePath1 As String
    Private spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Private cmbStatic As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Private cmbText As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Private dtpDate As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Private inthandle As Short
    Private blnhandle As Boolean
    ''' <summary>
    ''' Imports GDI's DeleteObject, which frees a GDI object handle and returns False if the handle
    ''' is not valid.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As System.IntPtr) As Boolean
    ''' <summary>
    ''' Created with the form, so it is empty rather than Nothing before any file is added.
    ''' </summary>
    Private lstfiles As New ArrayList
    Private strFName As String
    Private strFPath As String
    Private strFsize As Long
    Private intFileid As Integer
    Private strFullParentIDPath As String
    Private strPFID As String
    Private strColProfileID As String
    Private strPFVal As String = ""
    Private lkpProperty As RepositoryItemLookUpEdit
    Private strSql As String = ""
    Private dsproperty As DataSet = New DataSet
    Private drProp As DataRowView
    Private strPropValue As String = ""
    Private strPropID As String
    Private intPropValueId As Integer
    Dim fbCmdTemp As FbCommand
    Private lblThresh As New System.Windows.Forms.Label
    ''' <summary>
    ''' Created by field initializers, which run right after MyBase.New and before
    ''' InitializeComponent. Because these controls do not appear in the designer list above, they
    ''' exist without being placed on the form by the designer.
    ''' </summary>
    Private WithEvents hsbThreshold As New DevExpress.XtraEditors.HScrollBar
    Private WithEvents spnThres As New DevExpress.XtraEditors.SpinEdit
    Private intbright As Integer
    Private intContr As Integer
    Private intThresh As Integer
    ''' <summary>
    ''' Stays Nothing until assigned, because it has no initializer.
    ''' </summary>
    Private strApndFileId As String
    Private blnkeepchckout As Boolean
    Private blnclose As Boolean

End Class
