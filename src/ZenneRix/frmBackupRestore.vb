' Holds the state of a DevExpress form for backing up and restoring data, either to local files or
' to CD. Its locations are read through getXml when the form is built, and a temporary directory
' name is drawn from Path.GetTempPath and Rnd. Several delegate fields wrap methods of this class
' so they can be passed around or invoked later. Dispose releases the designer components before
' the base form is cleaned up.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Repository
''' <summary>
''' Form to Backup and Restore Data
''' </summary>
Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm
    'Managing Variables
    Dim BackupLocation As String = getXml("BackupLocation")
    ''' <summary>
    ''' Public, unlike the backup location, so code outside the form can read or replace it.
    ''' </summary>
    Public RestoreLocation As String = getXml("RestoreLocation")
    ''' <summary>
    ''' Rnd returns a Single from 0 up to but not including 1, joined as text. For example,
    ''' "C:\Temp\" &amp; 0.7055475 gives "C:\Temp\0.7055475". GetTempPath already ends with a
    ''' separator, so none is added here.
    ''' </summary>
    Dim TmpDir As String = Path.GetTempPath & Rnd()
    Dim thread As System.Threading.Thread
    'Burning Variables
    Dim customImage(10) As System.Drawing.Image
    Dim ImageFileName() As String = {"BackUp.png", "cd.gif", "CDRestore.gif", "File.gif", "FileRestore.gif", _
                                                                                  "Restore.png", "CD.png", "CDRestore.png", _
                                                                                  "File.png", "FileRestore.png"}
    Private filesize, splitSize As Long
    ''' <summary>
    ''' Starts at 1 rather than the Byte default of 0. As a Byte it can only hold 0 to 255.
    ''' </summary>
    Private splits As Byte = 1
    Private SplitsBurnOnDisk As Byte
    ''' <summary>
    ''' Untyped ArrayList, so items are stored as Object and must be cast when read back.
    ''' </summary>
    Dim rmDrives As New ArrayList
    ''' <summary>
    ''' Both flags start as False until code sets them.
    ''' </summary>
    Dim blnMediaChanged, blnCreateSafePoint As Boolean
    'CD Status
    Private Const CS_IDLE = 0
    Private Const CS_WRITING = 1
    Private Const CS_VERIFYING = 9

    'Locals
    Dim strBackupVersion As String
    ''' <summary>
    ''' Each delegate is bound here to one instance method, so the target is fixed when the form is
    ''' constructed.
    ''' </summary>
    Dim wl As New WriteLabel(AddressOf writelable)
    Dim strLabelMessage As String
    Dim hp As New Picture(AddressOf HidePicture)
    Dim cc As New ChangeCaption(AddressOf buttoncaption)

    ''' <summary>
    ''' WithEvents means that handlers declared with Handles attach automatically whenever one of
    ''' these fields is assigned.
    ''' </summary>
    Friend WithEvents pbarProgress As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblVerifyMessage As System.Windows.Forms.Label
    Dim blnRestore As Boolean
    Dim ip As New InitializeProgressbar(AddressOf DelegateInitializeProgressbar)
    ''' <summary>
    ''' A System.Threading.Timer calls back on a thread-pool thread, not on the form's UI thread.
    ''' </summary>
    Dim tmrProgress As System.Threading.Timer
    Dim editvalue As Integer
    Friend WithEvents MCDBurner As AxMCDBXLib.AxMCDBControl
    Friend WithEvents cbxVerifyDisk As DevExpress.XtraEditors.CheckEdit
    Dim up As New updateProgressbar(AddressOf DelegateUpdateProgressbar)
    Dim strButtonCaption As String
    Dim cbc As New ChageButtonCaption(AddressOf DelegateChangeButtonCaption)
    Dim strBackupSubDirectory As String
    Dim strFileName As String
    Dim mbd As New MakeButtonDisable(AddressOf DelegateMakeButtonDisable)
    Dim strRestoreSubDirectory As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tpMain As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpBackup As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpRestore As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tpShowProcessing As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gbShowProcess As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbMain As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbBackup As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbRestore As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cmdBack As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdNext As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents rbtnBackupRestore As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblBackupName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlLocalBackup As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbSpeed As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbSplitCD As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbEraseType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblfiledescription As System.Windows.Forms.Label
    Friend WithEvents lblfilename As System.Windows.Forms.Label
    Friend WithEvents lbldatetime As System.Windows.Forms.Label
    Friend WithEvents cmbBackupFolder As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblfiledescription1 As System.Windows.Forms.Label
    Friend WithEvents lblfilename1 As System.Windows.Forms.Label
    Friend WithEvents lbldatetime1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtRestorePath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmdRestorePath As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbldevicestat As System.Windows.Forms.Label
    Friend WithEvents lblmessage As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tcBackupRestore As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents rbtnBackupType As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cbxEraseDisk As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents pnlCDBackup As DevExpress.XtraEditors.PanelControl
    Friend WithEvents tmrMediaCheck As System.Windows.Forms.Timer

    ''' <summary>
    ''' InitializeComponent creates and assigns the WithEvents controls. Any code in New that
    ''' touches a control must come after it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components are released only on an explicit Dispose, not from finalization. The
        ' Nothing check covers a form that has no designer components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs in both cases so the base XtraForm can free its own resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
