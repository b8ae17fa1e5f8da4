' Sets the enabled state and visibility of the main form's toolbar buttons and menu items after a
' selection in the left-panel tree, driven by a numeric selection kind and an optional module
' code. Cut and copy depend on the kind. Paste is enabled when the cut/copy dataset's "Container"
' table has rows, when strEmpFld has a non-empty first entry, or when the clipboard holds a
' file-drop list. After the per-kind block, a fixed set of creation, editing and security commands
' is disabled unconditionally. The module code then adjusts the tab, thumbnail and refresh items,
' and any exception is shown only when Show_Error is set.
Imports System
Imports System.IO
Imports System.Drawing.Printing.PrinterSettings
Imports System.Drawing.Printing.PaperSize
Imports System.Drawing.Printing.PageSettings
Imports FirebirdSql.Data.Firebird
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Data.OleDb
Imports DevExpress.XtraGrid
Imports System.Data.SqlClient
Imports System.Management
Imports DevExpress.XtraTab
Imports DevExpress.BonusSkins
Imports DevExpress.XtraEditors.Repository
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'Check the values in Left Pannel Tree and enable or disable the menu
    Public Sub LCMenuEnableDisable(ByVal intFileFolder As Int16, Optional ByVal strModule1 As String = "")
        ' Kinds other than 2, 4 and 5 match no case and go straight to the shared settings after
        ' the Select.
        Try
            Select Case intFileFolder
                ' A drawer allows no clipboard or export commands, and its paste is off outright,
                ' so no clipboard check is needed.
                Case 2 'Drawer folder is selected
                    btnCut.Enabled = False
                    btnCopy.Enabled = False
                    miCut.Enabled = False
                    miCopy.Enabled = False
                    btnPaste.Enabled = False
                    miPaste.Enabled = False
                    miSendTo.Enabled = False
                    miBurnCDDVD.Enabled = False

                ' A cabinet cannot be cut or copied, but it can receive a paste, so paste
                ' availability is worked out below.
                Case 4  'Cabinet is Selected
                    btnCut.Enabled = False
                    btnCopy.Enabled = False
                    miCut.Enabled = False
                    miCopy.Enabled = False
                    miBurnCDDVD.Enabled = False
                    miAttachment.Enabled = False
                    ' The AndAlso keeps strEmpFld from being indexed when it is Nothing; either a
                    ' pending internal cut/copy or a non-empty first entry is enough to allow
                    ' paste.
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                        btnPaste.Enabled = True
                        miPaste.Enabled = True
                    Else
                        ' The clipboard is consulted only when nothing is pending internally; the
                        ' New DataObject is replaced by what ClipboardData returns, and file-drop
                        ' data makes files copied outside the program pasteable.
                        Dim iData As New DataObject
                        iData = ClipboardData()
                        If iData.GetDataPresent(DataFormats.FileDrop) Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If
                ' A file enables cut, copy, burn and send-to, and decides paste exactly as the
                ' cabinet case does.
                Case 5 'File is Selected

                    btnCut.Enabled = True
                    btnCopy.Enabled = True
                    miCut.Enabled = True
                    miCopy.Enabled = True
                    miBurnCDDVD.Enabled = True
                    miSendTo.Enabled = True
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                        btnPaste.Enabled = True
                        miPaste.Enabled = True
                    Else
                        Dim iData As New DataObject
                        iData = ClipboardData()
                        If iData.GetDataPresent(DataFormats.FileDrop) Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If
                    ' "F" and "L" choose between attachments and opening in a new tab; any other
                    ' code disables attachments and leaves miOpenInNewTab as it was.
                    If strModule1 = "F" Then

                        miAttachment.Enabled = False
                        miOpenInNewTab.Enabled = True

                    ElseIf strModule1 = "L" Then
                        miAttachment.Enabled = True
                        miOpenInNewTab.Enabled = False
                    Else
                        miAttachment.Enabled = False
                    End If

            End Select


            ' Check-in, check-out and undo-check-out stay hidden for every selection kind.
            miCheckInFile.Visibility = BarItemVisibility.Never
            miCheckOutFile.Visibility = BarItemVisibility.Never
            miUndocheckOut.Visibility = BarItemVisibility.Never

            ' The ampersand makes C the access key of the caption.
            miNewCabFolder.Caption = "New &Cabinet"

            miNewCabFolder.Enabled = False
            miScanDocs.Enabled = False
            miImportDoc.Enabled = False
            miSecurity.Enabled = False
            miProfile.Enabled = False
            miDeletefile.Enabled = False
            miRename.Enabled = False
            miSelectAll.Enabled = False
            miVersionHistory.Enabled = False
            miCustomField.Enabled = False
            miProfile.Enabled = False

            miArrangeIcon.Enabled = True
            miRefresh.Enabled = True

            btnNew.Enabled = False
            btnAddDocs.Enabled = False
            btnScanner.Enabled = False
            btnDelete.Enabled = False
            btnProfile.Enabled = False
            btnRecyclebin.Enabled = True
            btnProfilePanel.Enabled = False
            miSecurity.Enabled = False
            miProfile.Enabled = False
            miDeletefile.Enabled = False
            miProfile.Enabled = False
            btnDelete.Enabled = False
            btnProfile.Enabled = False
            miRename.Enabled = False
            miSelectAll.Enabled = False
            miVersionHistory.Enabled = False
            miCustomField.Enabled = False

            btnNew.Enabled = False
            btnAddDocs.Enabled = False
            btnScanner.Enabled = False
            btnRecyclebin.Enabled = True
            ' The profile panel button is already disabled above, so this root-tag test changes
            ' nothing further when the root is tagged "LC".
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                btnProfilePanel.Enabled = False
            End If

            ' The default empty module code turns thumbnails on here; "T" may turn them off again
            ' below.
            If strModule1 = "" Then
                btnThumbnail.Enabled = True
            End If

            ' For "T" or "S", navigation-style items are disabled; "T" also disables thumbnails,
            ' while "S" keeps them on, so with "S" refresh is off but thumbnails stay on.
            If strModule1 = "T" Or strModule1 = "S" Then
                miOpenInNewTab.Enabled = False
                miArrangeIcon.Enabled = False
                miCustomField.Enabled = False
                miRefresh.Enabled = False
                miRecycle_Bin.Enabled = False
                If strModule1 = "T" Then
                    btnThumbnail.Enabled = False
                Else
                    btnThumbnail.Enabled = True
                End If
            Else
                ' Every other code, including "", "F" and "L", keeps arrange and refresh enabled.
                miArrangeIcon.Enabled = True
                miRefresh.Enabled = True

            End If
        Catch ex As Exception
            ' Without Show_Error the failure is silent, and the menus keep whatever state was set
            ' before the exception.
            If Show_Error Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

End Class
