' Declares a DevExpress search form as a partial class, with its search state and its controls.
' The main constructor stores a trimmed starting path, turns an optional folder path into a short
' folder key, and records whether a saved search with a given number is being opened. Most fields
' are only declared here, with defaults such as blnAdvSearch False and idx -1. Each constructor
' calls InitializeComponent before setting any field, and Dispose frees the designer's component
' container before the base form cleans up.
Imports System.Data
Imports System.Threading
Imports System.Data.Odbc
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views

Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm
    Dim cmbTemp As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Private strPath As String
    Private strSearchText As String, strSearchQuery As String
    Dim dsTemp As DataSet
    ''' <summary>
    ''' dsSearch exists from construction onward, while dsTemp stays Nothing until something assigns
    ''' it.
    ''' </summary>
    Dim dsSearch As New DataSet
    Dim col1 As DataColumn, col2 As DataColumn, col3 As DataColumn, col4 As DataColumn
    ''' <summary>
    ''' In VB.NET one As clause types both names, so strDateCon and strDateConFld are both String.
    ''' </summary>
    Public strDateCon, strDateConFld As String
    Public strUID As String, strCkby As String, blnOwner As Boolean, blnChkby As Boolean, blnDate As Boolean, blnSize As Boolean, blnVer As Boolean
    Public strEditpath As String, strModuleName As String, strFolPath As String
    Private strSearchPath As String
    Private dtRow As DataRow
    Public blnAdvSearch As Boolean = False
    Private blnSubFol As Boolean = False
    Private strSerchCond As String
    Private intFindFol As Short = 1
    Private blnGroup As Boolean = False
    Private strLabel As String
    Private intProfileID As Integer
    Private blnSS As Boolean
    Private blnFillTabPage As Boolean
    Public thrResult As Thread
    Dim clsSr As clsSearch
    Private strSqlAllVer As String
    Private idx As Short = -1
    Private ext As String
    Private nidx As Integer = -1
    Dim objmyimg As New clsGetIcon
    Private intSSno As Short
    ''' <summary>
    ''' strFldPath, blnSaveSearch and intSaveSerchNo are optional, so callers can pass only the
    ''' default path; the saved-search values then default to False and 0.
    ''' </summary>
    Public Sub New(ByVal strDefPath As String, Optional ByVal blnSaveSearch As Boolean = False, Optional ByVal strFldPath As String = "", Optional ByVal intSaveSerchNo As Short = 0)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        strEditpath = strDefPath.Trim
        ' VB compares Nothing with a string as if it were "", so both empty cases match and leave
        ' strFolPath at its default of Nothing.
        Select Case strFldPath
            Case "", Nothing

            ' The value "0" gives an empty folder key instead of Nothing.
            Case "0"
                strFolPath = ""

            Case Else
                ' Takes the 10 characters after the last backslash: for "C:\Data\ABCDEFGHIJ" the
                ' backslash is at index 7, so the key is "ABCDEFGHIJ". With no backslash,
                ' LastIndexOf gives -1 and the key is the first 10 characters. Fewer than 10
                ' characters in that segment makes Substring throw ArgumentOutOfRangeException.
                strFolPath = strFldPath.Substring(strFldPath.LastIndexOf("\") + 1, 10)
        End Select

        ' blnSS and intSSno hold the saved-search flag and number exactly as passed.
        blnSS = blnSaveSearch
        intSSno = intSaveSerchNo
    End Sub

    ''' <summary>
    ''' This constructor only builds the controls, so strEditpath and strFolPath stay Nothing and
    ''' blnSS stays False.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub InitializeGrid()

    End Sub

    ''' <summary>
    ''' Managed components are released only on an explicit Dispose call, not during finalization.
    ''' The base Dispose runs in both cases.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Holds the designer-created components that Dispose releases; it may be Nothing, which the
    ''' check above allows for.
    ''' </summary>
    Private components As IContainer

#Region "InitializeComponent"

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses in the class attach event handlers to
    ''' them.
    ''' </summary>
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents gbxSimpleSearch As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbxOtherDet As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbkDate As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbkSize As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents gbxDate As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblThrough As System.Windows.Forms.Label
    Friend WithEvents lblBetween As System.Windows.Forms.Label
    Friend WithEvents cmbDate As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents gbkSize As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmbSize As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents gbxAdvSearch As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents spnDays As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents gdSearch As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewSearch As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnAddCondition As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdvSearch As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnResult As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnEditPath As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbOwner As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblOwner As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents rbtnVersion As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cmbCheckOut As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents rbtnDate As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents rbtnDays As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents dtpThrough As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dtpFrom As DevExpress.XtraEditors.DateEdit
    Friend WithEvents spnSize As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents gbxCriteria As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbxSearch As DevExpress.XtraEditors.GroupControl
    Friend WithEvents rbtnOpt As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents tbxSearchText As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cbkVersionNote As DevExpress.XtraEditors.CheckEdit
#End Region


End Class
