Imports DevExpress.Utils
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraGrid.Views.Grid
Imports ZenneRix.clsmain
Imports Lucene.Net
Imports Lucene.Net.Analysis
Imports ZenneRix.main
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32

Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every WithEvents control is created inside InitializeComponent, so code that reads or sets
    ''' controls must run after this call or it meets Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, because finalizer-time
        ' cleanup must not touch other managed objects. components stays Nothing if the designer
        ' created nothing that needs it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call comes last so the form and its child controls are torn down after the
        ' components they may still reference.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this ActiveX burner control, and AxHost controls
    ''' need the UI thread to be STA or they throw when created.
    ''' </summary>
    Friend WithEvents MCDBurner As AxMCDBXLib.AxMCDBControl
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents NavBarControl2 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents NPreference As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents nbiRepository As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiTask As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents chkSendErrors As DevExpress.XtraEditors.CheckEdit

    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents pnlTree As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ToolTipController1 As DevExpress.Utils.ToolTipController

#End Region

    ''' <summary>
    ''' The adapters start as Nothing and must be assigned before use, unlike the two DataSets,
    ''' which exist as soon as the form is constructed.
    ''' </summary>
    Private fbdapprop As FbDataAdapter
    Private fbdapprof As FbDataAdapter
    Private fbdstprop As New DataSet
    Private fbdstprof As New DataSet
    ''' <summary>
    ''' Dim at class level makes these fields Private. The Boolean flags start as False and the
    ''' strings start as Nothing.
    ''' </summary>
    Dim strOption As String
    Dim blnTask As Boolean
    Dim blnCDBurning As Boolean 'To check whether the CD Burning option enabled
    Dim blncheck As Boolean 'To avoid recursive
    Dim blngen As Boolean 'General option set flag
    Dim blnindex As Boolean 'To enable and disable the index grid
    Dim blnrep As Boolean 'To identify the repositoy saving
    ''' <summary>
    ''' Both DataTables start as Nothing, so anything that reads them before they are assigned gets
    ''' a NullReferenceException.
    ''' </summary>
    Dim dtFolder As DataTable 'datatable to contain folders in repository
    Dim dtContainer As DataTable 'datatable to contain container related to love in the folder
    Dim DocFolderPath As String
    Dim blnExport As Boolean
    Dim dtFileRow As DataRow
    ''' <summary>
    ''' An open Lucene IndexWriter holds the index directory's write lock until it is closed, so a
    ''' second writer on the same index fails while this one stays open.
    ''' </summary>
    Dim writer As Lucene.Net.Index.IndexWriter
End Class
