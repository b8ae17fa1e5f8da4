' Adds one image list field to the main form, a DevExpress XtraForm whose class is split across
' partial files.
Imports System.Drawing.Pen
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics
Imports System.Drawing.Bitmap

Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Threading
Imports System.Drawing.Printing

Imports System.Runtime.InteropServices.Marshal 'For IconDestroy
Imports System.Runtime.InteropServices 'to create the variables
Imports System.Runtime.InteropServices.ComTypes
Imports IWshRuntimeLibrary 'for getting the LNK file's commandline arguments and start dir.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' WithEvents lets methods of frmMain in any partial file handle this list's events with a
    ''' Handles clause; the field stays Nothing until an ImageList is assigned to it.
    ''' </summary>
    Public WithEvents imgSafeVault As System.Windows.Forms.ImageList
#End Region
End Class
