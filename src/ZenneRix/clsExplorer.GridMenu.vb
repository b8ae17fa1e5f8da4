' Configures the grid's right-click popup menu, held on objmain, for the kind of file or folder
' entry that is selected, based on a numeric position code. SetGridMenuOnFileFolder first makes a
' fixed set of menu items visible. A Select Case on the code then hides, enables or disables items
' and sets the Open caption. Codes come in pairs that share one branch, and an inner test on the
' first code of each pair decides which items stay usable. Paste also depends on shared cut/copy
' state (the dsCutCopy Container table and strEmpFld) and on whether the clipboard holds a
' file-drop list.
#Region "Imports"

Imports FirebirdSql.Data.Firebird
Imports ZenneRix.ControlGrid.SelectionFilter
Imports ZenneRix.clsServiceReceiver

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Threading.Thread
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraPrinting
Imports System.Windows.Forms.DataFormats
Imports System.Windows.Forms.FileDialog
Imports System.Management
Imports DevExpress.XtraGrid
Imports Outlook = Microsoft.Office.Interop.Outlook

Imports CDIntfEx ' CDIntfEx
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports MelraNexApp.ClsDBFolderInfo
Imports DevelopDotNet.Compression
Imports System.Data.OleDb
Imports DevExpress.XtraBars
Imports DVShellContext
Imports AxMCDBXLib
Imports Shell32
Imports FileOperations

Imports System.Security.Cryptography

#End Region

#Region "comment"
''' ;/********************************************************************
''' * module				= clsExplorer.vb
''' * Description        = Control Explorer
''' ***********************************************************************/
#End Region

#Region "Class clsExplorer"

Partial Public Class clsExplorer

#Region "Private SetGridMenuOnFileFolder"

    ''' <summary>
    ''' Only changes state on objmain's bar items and returns nothing, so it has to run before the
    ''' grid popup is shown. flgCheckInOut is read only by codes 0 and 6. blnSafeNode is read only
    ''' by codes 2 and 4, where True hides Search instead of enabling it. A code with no matching
    ''' Case, and code 5, leaves every item in the state the common reset below gives it.
    ''' </summary>
    Private Sub SetGridMenuOnFileFolder(ByVal intPosition As Int16, Optional ByVal flgCheckInOut As Boolean = False, Optional ByVal blnSafeNode As Boolean = False)
        ' Every call starts by forcing a fixed list of items back to Always visible, so a Never
        ' set by an earlier call for another code does not linger. Only Visibility is reset, not
        ' Enabled, so an item a case does not touch keeps the Enabled value from the previous
        ' call. btnAddpages and imPopupGV_SelectAll are not in this list; every case except 5 sets
        ' btnAddpages itself.
        Try
            '/ Show Common Menu
            objmain.imPopupGV_Open.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_newFolder.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_BurnCD.Visibility = BarItemVisibility.Always
            objmain.mi_popAddDocs.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Always
            objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Always
            objmain.mi_popCheckin.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Always
            objmain.mi_popsendto.Visibility = BarItemVisibility.Always
            objmain.mi_popEmailDlg.Visibility = BarItemVisibility.Always
            objmain.mi_popFolderDlg.Visibility = BarItemVisibility.Always

            objmain.mi_btnCopy.Visibility = BarItemVisibility.Always
            objmain.mi_btnCut.Visibility = BarItemVisibility.Always
            objmain.mi_btnPaste.Visibility = BarItemVisibility.Always
            objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Always
            objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_Search.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_Refresh.Visibility = BarItemVisibility.Always
            objmain.mi_popDelFileFolder.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_Rename.Visibility = BarItemVisibility.Always
            objmain.imPopupGV_Property.Visibility = BarItemVisibility.Always
            objmain.btnOpenwith.Visibility = BarItemVisibility.Always

            ' Each pair of codes shares one branch. The inner If on the first code of the pair
            ' gives it the fuller menu, and the second code gets the reduced one. Example: 2 and 7
            ' both enable Open, New Tab and Copy, but only 2 enables Rename, Add Docs, Scan and
            ' New Folder.
            Select Case intPosition

            '******************************************************************************
            'Select Case 0,6, if s located at Third Treeview top and bottom
            '******************************************************************************

                Case 0, 6
                    ' The ampersand makes V the access key of the Open item for these codes. Other
                    ' cases change the caption, so it has to be set again on every call.
                    objmain.imPopupGV_Open.Caption = "&View"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_newFolder.Enabled = True
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.btnAddpages.visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    
                    ' With flgCheckInOut True, the check-out item stays visible but greyed and
                    ' Undo Checkout is offered. With False, check-out is usable and Undo Checkout
                    ' is hidden. Check-in is hidden either way for these codes.
                    If flgCheckInOut Then
                        objmain.mi_PopCheckinOut.Enabled = False
                        objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Always
                        objmain.imPopupGV_UndoCheckout.Enabled = True
                    Else
                        objmain.mi_PopCheckinOut.Enabled = True
                        objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                    End If
                    objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = True
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = True
                    objmain.mi_btnPaste.Enabled = False
                    ' Search, Add Docs, Scan and New Tab are hidden for both 0 and 6, and Paste is
                    ' greyed, so no pasting or adding of content is offered from these entries.
                    objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Never

                    ' Code 6 keeps the same entries as 0 but hides audit and version history and
                    ' greys Rename and Open With.
                    If intPosition = 0 Then 'Third Treeview
                        objmain.mi_btnShowaudit.Enabled = True
                        objmain.mi_btnShowVersion.Enabled = True
                        objmain.imPopupGV_Rename.Enabled = True
                        objmain.btnOpenwith.Enabled = True
                    Else
                        objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                        objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Rename.Enabled = False
                        objmain.btnOpenwith.Enabled = False
                    End If

                Case 1, 9                                       'Checkout Document 
                    ' Here the entry is handled as already checked out. Check-out is hidden, while
                    ' check-in and Undo Checkout are enabled. Cut, Paste, Rename and Open With are
                    ' greyed, and Add Docs, Scan, New Tab and Add Pages are hidden for both codes.
                    objmain.imPopupGV_Open.Caption = "&Open Checked Out Doc"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                    objmain.mi_popCheckin.Enabled = True
                    objmain.imPopupGV_UndoCheckout.Enabled = True
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = True
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = False
                    objmain.mi_btnPaste.Enabled = False
                    objmain.btnOpenwith.Enabled = False
                    objmain.imPopupGV_Rename.Enabled = False
                    objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Never
                    objmain.btnAddpages.visibility = BarItemVisibility.Never
                    ' Audit and version history are offered only for code 1; code 9 hides both.
                    If intPosition = 1 Then
                        objmain.mi_btnShowaudit.Enabled = True
                        objmain.mi_btnShowVersion.Enabled = True
                    Else
                        objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                        objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                    End If                                      'Checkout Document (Ends)

                ' For codes 2 and 7, Email is greyed, and check-in, check-out, Undo Checkout and
                ' Add Pages are all hidden.
                Case 2, 7
                    objmain.imPopupGV_Open.Caption = "&Open"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Enabled = True
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = False
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = True
                    objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.btnOpenwith.Enabled = False
                    objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                    objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                    objmain.btnAddpages.visibility = BarItemVisibility.Never

                    ' Code 2 is the only code in this branch that can paste, rename, add
                    ' documents, scan or create a folder. Audit and version are hidden for both
                    ' codes.
                    If intPosition = 2 Then
                        objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                        objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                        ' blnSafeNode True removes Search from the menu rather than greying it.
                        If Not blnSafeNode Then
                            objmain.imPopupGV_Search.Enabled = True
                        Else
                            objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                        End If
                        objmain.imPopupGV_Rename.Enabled = True
                        objmain.mi_popAddDocs.Enabled = True
                        objmain.imPopupGV_Scan.Enabled = True
                        objmain.imPopupGV_newFolder.Enabled = True

                        ' Paste is enabled when an internal cut/copy is pending, that is, when the
                        ' Container table of dsCutCopy has at least one row or strEmpFld is set.
                        ' Or evaluates both operands. If the data set has no table named
                        ' Container, the Rows access throws and the Catch below handles it. Only
                        ' when neither condition holds is the clipboard consulted.
                        If dsCutCopy.Tables("Container").Rows.Count > 0 Or strEmpFld IsNot Nothing Then 'Enable/Disable Paste Button.
                            objmain.mi_btnPaste.Enabled = True
                        Else
                            Dim objFileDropData As New DataObject
                            ' The result of ClipboardData replaces the new DataObject. Paste is
                            ' then enabled only if that data carries the Windows file-drop format,
                            ' the list of files placed on the clipboard by a file copy.
                            objFileDropData = ClipboardData()
                            If objFileDropData.GetDataPresent(FileDrop) Then
                                objmain.mi_btnPaste.Enabled = True
                            Else
                                objmain.mi_btnPaste.Enabled = False
                            End If
                        End If
                    Else
                        ' Code 7 greys Search, Rename, Paste and New Folder and hides Add Docs and
                        ' Scan.
                        objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                        objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Search.Enabled = False
                        objmain.imPopupGV_Rename.Enabled = False
                        objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                        objmain.mi_btnPaste.Enabled = False
                        objmain.imPopupGV_newFolder.Enabled = False
                    End If

                ' Codes 3 and 13 hide Copy and Cut as well as the check-in/out items, so Paste is
                ' the only clipboard command left on the menu.
                Case 3, 13
                    objmain.imPopupGV_Open.Caption = "&Open"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Enabled = True
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                    objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                    objmain.mi_btnCopy.Visibility = BarItemVisibility.Never
                    objmain.mi_btnCut.Visibility = BarItemVisibility.Never
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = False
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.btnAddpages.visibility = BarItemVisibility.Never
                    ' Code 3 enables New Folder, Add Docs, Scan and Rename. Code 13 hides the
                    ' first three and greys Rename.
                    If intPosition = 3 Then
                        objmain.imPopupGV_newFolder.Enabled = True
                        objmain.mi_popAddDocs.Enabled = True
                        objmain.imPopupGV_Scan.Enabled = True
                        objmain.imPopupGV_Rename.Enabled = True
                    Else
                        objmain.imPopupGV_newFolder.Visibility = BarItemVisibility.Never
                        objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Rename.Enabled = False

                    End If
                    ' Same Paste rule as for code 2, but here it applies to both 3 and 13.
                    ' Example: with an empty Container table, strEmpFld Nothing and no files on
                    ' the clipboard, Paste ends up greyed.
                    If dsCutCopy.Tables("Container").Rows.Count > 0 Or strEmpFld IsNot Nothing Then 'Enable/Disable Paste Button.
                        objmain.mi_btnPaste.Enabled = True
                    Else
                        Dim objFileDropData As New DataObject
                        objFileDropData = ClipboardData()
                        If objFileDropData.GetDataPresent(FileDrop) Then
                            objmain.mi_btnPaste.Enabled = True
                        Else
                            objmain.mi_btnPaste.Enabled = False
                        End If
                    End If
                    
                    objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                    objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                    ' Search is enabled for both codes here; code 13 turns it off again below.
                    objmain.imPopupGV_Search.Enabled = True
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.btnOpenwith.Enabled = False

                    ' This block has to stay after the general settings above, because it
                    ' overrides the Enabled = True already given to Open, New Tab and Search. For
                    ' 13 the menu keeps Paste, Delete, Refresh and Properties but cannot open or
                    ' search. Moving it earlier would let the later lines re-enable those items.
                    If intPosition = 13 Then
                        objmain.imPopupGV_Open.Enabled = False
                        objmain.imPopupGV_NewTab.Enabled = False
                        objmain.imPopupGV_Search.Enabled = False
                        objmain.imPopupGV_Open.Enabled = False

                    End If

                ' For both codes, check-out is hidden while check-in and Undo Checkout are
                ' enabled. Audit and version are hidden, and Email is greyed.
                Case 4, 10 'Retention/Disposition Document
                    objmain.imPopupGV_Open.Caption = "&Open"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Enabled = True
                    objmain.imPopupGV_newFolder.Enabled = True
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                    objmain.mi_popCheckin.Enabled = True
                    objmain.imPopupGV_UndoCheckout.Enabled = True
                    objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                    objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = False
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = True
                    objmain.btnOpenwith.Enabled = False
                    objmain.btnAddpages.visibility = BarItemVisibility.Never
                    ' Paste follows the same rule as codes 2 and 3, for both 4 and 10.
                    If dsCutCopy.Tables("Container").Rows.Count > 0 Or strEmpFld IsNot Nothing Then 'Enable/Disable Paste Button.
                        objmain.mi_btnPaste.Enabled = True
                    Else
                        Dim objFileDropData As New DataObject
                        objFileDropData = ClipboardData()
                        If objFileDropData.GetDataPresent(FileDrop) Then
                            objmain.mi_btnPaste.Enabled = True
                        Else
                            objmain.mi_btnPaste.Enabled = False
                        End If
                    End If
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    ' Code 4 gets Rename, Add Docs, Scan and Search, unless blnSafeNode hides
                    ' Search. Code 10 greys Rename and Search and hides Add Docs and Scan.
                    If intPosition = 4 Then
                        objmain.imPopupGV_Rename.Enabled = True
                        If Not blnSafeNode Then
                            objmain.imPopupGV_Search.Enabled = True
                        Else
                            objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                        End If
                        objmain.mi_popAddDocs.Enabled = True
                        objmain.imPopupGV_Scan.Enabled = True
                    Else
                        objmain.imPopupGV_Rename.Enabled = False
                        objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                        objmain.imPopupGV_Search.Enabled = False
                    End If

                Case 8, 11
                    ' The caption has no ampersand, so the item has no access key for these codes.
                    ' New Tab, New Folder, Add Docs, Scan, Search, audit and version are hidden,
                    ' and Paste and Rename are greyed for both codes.
                    objmain.imPopupGV_Open.Caption = "View"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_newFolder.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_popAddDocs.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Scan.Visibility = BarItemVisibility.Never
                    ' Code 8 offers check-out only. Code 11 is the opposite: it offers check-in
                    ' and Undo Checkout with check-out hidden.
                    If intPosition = 8 Then
                        objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                        objmain.mi_PopCheckinOut.Enabled = True
                        objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    Else
                        objmain.imPopupGV_UndoCheckout.Enabled = True
                        objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                        objmain.mi_popCheckin.Enabled = True
                    End If
                    objmain.mi_popsendto.Enabled = True
                    objmain.mi_popEmailDlg.Enabled = False
                    objmain.mi_popFolderDlg.Enabled = True
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = True
                    objmain.mi_btnPaste.Enabled = False
                    objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                    objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_Rename.Enabled = False
                    objmain.imPopupGV_SelectAll.Enabled = True
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.btnOpenwith.Enabled = False
                    objmain.btnAddpages.visibility = BarItemVisibility.Never

                Case 12, 14 'Recycle Bin
                    ' For both codes, Add Docs and Scan stay visible but greyed, and every
                    ' check-in/out item, Search, audit and version is hidden. Paste, Rename and
                    ' Open With are greyed.
                    objmain.imPopupGV_Open.Caption = "&Open"
                    objmain.imPopupGV_Open.Enabled = True
                    objmain.imPopupGV_NewTab.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_newFolder.Visibility = BarItemVisibility.Never
                    objmain.btnAddpages.visibility = BarItemVisibility.Never
                    objmain.imPopupGV_BurnCD.Enabled = True
                    objmain.mi_popAddDocs.Enabled = False
                    objmain.imPopupGV_Scan.Enabled = False
                    objmain.mi_PopCheckinOut.Visibility = BarItemVisibility.Never
                    objmain.mi_popCheckin.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_UndoCheckout.Visibility = BarItemVisibility.Never
                    objmain.mi_popsendto.Enabled = True
                    ' The only difference between the two codes is Email, which is usable for 14
                    ' and greyed for 12.
                    If intPosition = 12 Then
                        objmain.mi_popEmailDlg.Enabled = False
                    Else
                        objmain.mi_popEmailDlg.Enabled = True
                    End If
                    objmain.mi_btnCopy.Enabled = True
                    objmain.mi_btnCut.Enabled = True
                    objmain.mi_btnPaste.Enabled = False
                    objmain.mi_btnShowaudit.Visibility = BarItemVisibility.Never
                    objmain.mi_btnShowVersion.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Search.Visibility = BarItemVisibility.Never
                    objmain.imPopupGV_Refresh.Enabled = True
                    objmain.mi_popDelFileFolder.Enabled = True
                    objmain.imPopupGV_Rename.Enabled = False
                    objmain.imPopupGV_Property.Enabled = True
                    objmain.btnOpenwith.Enabled = False

                ' Code 5 matches but changes nothing. The menu keeps the all-visible state from
                ' the reset, plus the Enabled flags and Open caption left by the previous call.
                Case 5

            End Select
        Catch ex As Exception
            ' Any failure, including a missing Container table, is swallowed unless Show_Error is
            ' True, in which case the full exception text is shown. Either way, the menu keeps
            ' whatever partial state was reached before the throw.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class

#End Region
