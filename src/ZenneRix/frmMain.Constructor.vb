' Partial main form: builds the form's designer controls when it is constructed, releases the
' designer component container when it is disposed, and declares the shared and per-instance state
' that the rest of the form's code works with. Field initializers run before the constructor body,
' so every object field here already exists when InitializeComponent runs.
Imports Index_Filter
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports System.Net.Mail
Imports DevExpress.XtraTreeList
Imports System.ComponentModel
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors.ViewInfo
Imports FileSearch
Imports Search
Imports System.Data.OleDb
Imports DevExpress.XtraTab
Imports DevExpress.XtraBars
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Shared, so a single value is seen by every instance of the form; it starts False.
    ''' </summary>
    Private Shared systemShutdown As Boolean = False
    ''' <summary>
    ''' &amp;H11 is the Windows WM_QUERYENDSESSION message, which is sent when the user session is
    ''' ending.
    ''' </summary>
    Private Shared WM_QUERYENDSESSION As Integer = &H11

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Controls exist only after InitializeComponent returns, so any later setup must follow that
    ''' call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Errors raised while disposing are caught here; they are shown only when Show_Error is
        ' True and are otherwise silently ignored.
        Try
            ' The component container is released only on an explicit dispose, but the base class
            ' is disposed in both cases.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As System.Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

    '/// Displays the icon in the system tray.
    Friend WithEvents dvpNotifyIcon As System.Windows.Forms.NotifyIcon = New System.Windows.Forms.NotifyIcon

    Dim ResizeFlag As Boolean = False
    Dim pt As Point = New Point
    Dim objGrid As ArrayList = New ArrayList
    Friend dtSearch As DataSet = New DataSet
    Dim bolnode As Boolean = False 'grid condition variable grid deletion
    Dim fbcomTaskAlert As FbCommand = New FbCommand
    Friend blnOpenFilwithCheckout As Boolean = True

    Dim HitPoint As Point = New Point


    Dim blnFirstActive As Boolean = True
    Friend iconCombo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Dim blnActive As Boolean = True
    Dim trvExpandMode As Integer = 0
    Friend intNoOfPages As Integer = 0
    ''' <summary>
    ''' This array starts with one element, because a bound of 0 means index 0 only.
    ''' </summary>
    Dim copyStr(0) As String

End Class
