' Sets the enabled state, visibility and captions of the explorer form's menu items and toolbar
' buttons according to the kind of item selected. MenuEnableDisable reads the first two characters
' of the item key as a type code and runs the matching branch of a Select Case. Some branches also
' test the Tag of the tree's focused node, and the "FL" branch asks IsCheckOut1 whether the item
' is checked out. Paste depends on cut/copy state shared with the rest of the form (the dsCutCopy
' "Container" table and strEmpFld) or, failing that, on file-drop data from the clipboard. A
' blnClickOnGrid check runs after every branch, and errors inside the body are reported only when
' Show_Error is set.
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports ZenneRix.CommonFunctions
Imports ZenneRix.FolderBrowserDialogEx
Imports ZenneRix.Constants

Partial Public Class frmMain
Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Strstring is an item key whose first two characters pick the branch, so a key such as
    ''' "FD00000005" gives "FD". strCheckout defaults to "0" and is passed only to IsCheckOut1. The
    ''' method does not reset every control: anything a branch leaves alone keeps the state an
    ''' earlier call gave it. The result therefore depends on the previous selection as well as on
    ''' this one.
    ''' </summary>
    Public Sub MenuEnableDisable(ByVal Strstring As String, Optional ByVal strCheckout As String = "0")

        ' This runs before the Try, so a Nothing key or a key shorter than two characters throws
        ' straight to the caller and skips the error handler below. Only the prefix picks the
        ' branch; the full key is used again only in the check-out test.
        Dim strSystemTag As String = Strstring.ToString.Substring(0, 2)

        Try

            ' These defaults apply on every call before branching. Version history starts
            ' disabled, and only the "FL" branch turns it back on. Custom fields, arrange icons
            ' and refresh start enabled, and only the "SV" fallback path switches the first two
            ' off.
            miVersionHistory.Enabled = False
            miCustomField.Enabled = True
            miArrangeIcon.Enabled = True
            miRefresh.Enabled = True

            ' Each code gets its own fixed set of states. A code with no matching Case only turns
            ' on print, close tab and exit.
            Select Case strSystemTag

                ' Only two items are switched off here. Everything else keeps the defaults above
                ' plus whatever the previous call left.
                Case "DD"
                    miOpenInNewTab.Enabled = False
                    miRename.Enabled = False

                Case "SV"

                    ' This is enabled for both sub-branches below, whatever node has focus.
                    btnProfilePanel.Enabled = True

                    ' The focused node's Tag decides the sub-branch, not the key passed in. Only a
                    ' Tag exactly equal to "DR00000001" gets the folder-style set with new folder,
                    ' import, scan and paste; any other Tag gets a mostly disabled set. A Nothing
                    ' FocusedNode throws here, and the Catch then leaves the controls partly
                    ' updated.
                    If trvExplorer.FocusedNode.Tag = "DR00000001" Then
                        miOpenInNewTab.Enabled = True
                        miNewCabFolder.Caption = "New &Folder"
                        miNewCabFolder.Enabled = True
                        miBurnCDDVD.Enabled = True

                        miImportDoc.Enabled = True
                        miScanDocs.Enabled = True
                        miSendTo.Enabled = True
                        ' Attachments are enabled only by the "FL" branch; this and the other
                        ' folder-like paths switch them off.
                        miAttachment.Enabled = False
                        btnThumbnail.Enabled = True
                        ' This branch hides all three check items; only the "FL" branch ever makes
                        ' them visible.
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miUndocheckOut.Visibility = BarItemVisibility.Never
                        miProfile.Enabled = True
                        miCut.Enabled = False
                        miCopy.Enabled = False
                        miDeletefile.Enabled = False
                        miRename.Enabled = False
                        miRecycle_Bin.Enabled = True
                        PanelControl1.Visible = True
                        GrpFill.Visible = True
                        btnNew.Enabled = True

                        btnAddDocs.Enabled = True
                        btnScanner.Enabled = True
                        btnDelete.Enabled = False
                        btnProfile.Enabled = True
                        btnRecyclebin.Enabled = True
                        btnCut.Enabled = False
                        btnCopy.Enabled = False

                        miArrangeIcon.Enabled = True
                        miCustomField.Enabled = True
                        ' This paste rule is shared by the "SV", "DR", "FD", "FL", "DF" and "MS"
                        ' branches. Paste is on when the "Container" table holds at least one row
                        ' or strEmpFld has a non-empty first entry. Or evaluates both sides, so
                        ' the Container table must exist even when strEmpFld is set. AndAlso stops
                        ' a Nothing strEmpFld from being indexed.
                        If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True

                        Else
                            Dim objClipData As New System.Windows.Forms.DataObject()

                            ' This is reached only when nothing is pending in the form's own
                            ' cut/copy state. File-drop data in the object from ClipboardData is
                            ' enough to enable both paste controls; with neither source, both are
                            ' disabled.
                            objClipData = ClipboardData()
                            If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                                btnPaste.Enabled = True
                                miPaste.Enabled = True
                            Else
                                btnPaste.Enabled = False
                                miPaste.Enabled = False
                            End If
                        End If
                    Else
                        ' This fallback covers any other focused Tag under "SV". Creation, import,
                        ' editing and paste are all off, and the caption switches to "New
                        ' &Cabinet". Only the recycle bin stays reachable, along with the profile
                        ' panel enabled above.
                        miOpenInNewTab.Enabled = False
                        miNewCabFolder.Caption = "New &Cabinet"
                        miNewCabFolder.Enabled = False
                        miBurnCDDVD.Enabled = False
                        miScanDocs.Enabled = False
                        miImportDoc.Enabled = False
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miUndocheckOut.Visibility = BarItemVisibility.Never
                        miSendTo.Enabled = False
                        miSecurity.Enabled = False
                        miProfile.Enabled = False

                        miCut.Enabled = False
                        miCopy.Enabled = False
                        miPaste.Enabled = False
                        miDeletefile.Enabled = False
                        miRename.Enabled = False
                        miSelectAll.Enabled = False
                        ' This path is the only one that switches off arrange icons and custom
                        ' fields after the defaults enabled them.
                        miArrangeIcon.Enabled = False
                        miCustomField.Enabled = False
                        miRecycle_Bin.Enabled = True
                        btnThumbnail.Enabled = False
                        GrpFill.Visible = True
                        btnNew.Enabled = False
                        btnAddDocs.Enabled = False
                        btnScanner.Enabled = False
                        btnCut.Enabled = False
                        btnCopy.Enabled = False
                        btnPaste.Enabled = False
                        btnDelete.Enabled = False
                        btnProfile.Enabled = False
                        btnRecyclebin.Enabled = True
                    End If

                ' This sets cabinet-level state. The caption reads "New &Cabinet" and creating a
                ' new item stays possible, but document actions, editing and paste are all off,
                ' and no clipboard check is made. The recycle bin stays enabled, as in every
                ' branch that sets it.
                Case "DV"
                    btnThumbnail.Enabled = True
                    miOpenInNewTab.Enabled = True
                    miNewCabFolder.Caption = "New &Cabinet"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = False

                    miScanDocs.Enabled = False
                    miImportDoc.Enabled = False
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Visibility = BarItemVisibility.Never
                    miSendTo.Enabled = False
                    miSecurity.Enabled = False
                    miProfile.Enabled = False
                    miCut.Enabled = False
                    miCopy.Enabled = False
                    miPaste.Enabled = False
                    miDeletefile.Enabled = False
                    miRename.Enabled = False
                    miSelectAll.Enabled = False
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = False
                    btnScanner.Enabled = False
                    btnCut.Enabled = False
                    btnCopy.Enabled = False
                    btnPaste.Enabled = False
                    btnDelete.Enabled = False
                    btnProfile.Enabled = False
                    btnRecyclebin.Enabled = True
                    miRecycle_Bin.Enabled = True

                ' The check items are hidden for this code. Which of the two menu sets follows
                ' depends on the focused node's Tag, not on the key.
                Case "DR"
                    btnThumbnail.Enabled = True
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Visibility = BarItemVisibility.Never

                    ' Under a "DV" node the item is treated as a cabinet: no import or scan, and
                    ' the caption offers a new cabinet. This branch switches the paste items off.
                    If trvExplorer.FocusedNode.Tag = "DV" Then
                        miOpenInNewTab.Enabled = True
                        miNewCabFolder.Caption = "New &Cabinet"
                        miNewCabFolder.Enabled = True

                        miBurnCDDVD.Enabled = False

                        miImportDoc.Enabled = False
                        miScanDocs.Enabled = False
                        miSendTo.Enabled = True
                        miAttachment.Enabled = False
                        miProfile.Enabled = True
                        miCut.Enabled = False
                        miCopy.Enabled = False
                        ' Unlike the "SV" folder path, delete and rename are available in both
                        ' "DR" sub-branches, while cut and copy stay off.
                        miDeletefile.Enabled = True
                        miRename.Enabled = True
                        miRecycle_Bin.Enabled = True
                        btnNew.Enabled = True

                        btnAddDocs.Enabled = False
                        btnScanner.Enabled = False
                        btnDelete.Enabled = True
                        btnProfile.Enabled = True
                        btnRecyclebin.Enabled = True
                        btnCut.Enabled = False
                        btnCopy.Enabled = False
                        btnPaste.Enabled = False
                        miPaste.Enabled = False
                    Else
                        ' Any other focused Tag gets the folder-style set: the caption reads "New
                        ' &Folder", and import, scan and burn are enabled. Paste is decided by the
                        ' shared rule below.
                        miOpenInNewTab.Enabled = True
                        miNewCabFolder.Caption = "New &Folder"
                        miNewCabFolder.Enabled = True
                        miBurnCDDVD.Enabled = True

                        miImportDoc.Enabled = True
                        miScanDocs.Enabled = True
                        miSendTo.Enabled = True
                        miAttachment.Enabled = False
                        miProfile.Enabled = True
                        miCut.Enabled = False
                        miCopy.Enabled = False
                        miDeletefile.Enabled = True
                        miRename.Enabled = True
                        miRecycle_Bin.Enabled = True
                        btnNew.Enabled = True

                        btnAddDocs.Enabled = True
                        btnScanner.Enabled = True
                        btnDelete.Enabled = True
                        btnProfile.Enabled = True
                        btnRecyclebin.Enabled = True
                        btnCut.Enabled = False
                        btnCopy.Enabled = False
                        If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True

                        Else
                            Dim objClipData As New System.Windows.Forms.DataObject()

                            objClipData = ClipboardData()
                            If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                                btnPaste.Enabled = True
                                miPaste.Enabled = True
                            Else
                                btnPaste.Enabled = False
                                miPaste.Enabled = False
                            End If
                        End If

                    End If

                ' Cut and copy are enabled here and in "FL", and in "MS" outside a cabinet. Paste
                ' follows the shared rule.
                Case "FD"
                    btnThumbnail.Enabled = True
                    miOpenInNewTab.Enabled = True
                    miNewCabFolder.Caption = "New &Folder"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = True

                    miImportDoc.Enabled = True
                    miScanDocs.Enabled = True
                    miSendTo.Enabled = True
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Visibility = BarItemVisibility.Never

                    miCut.Enabled = True
                    miCopy.Enabled = True
                    miDeletefile.Enabled = True
                    miRename.Enabled = True
                    ' Send-to-folder is only ever switched on, by this branch, "FL" and "MS"; no
                    ' branch in this method disables it.
                    miSenttoFolder.Enabled = True
                    miAttachment.Enabled = False

                    miProfile.Enabled = True
                    miRecycle_Bin.Enabled = True
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = True
                    btnScanner.Enabled = True
                    btnCut.Enabled = True
                    btnCopy.Enabled = True
                    btnDelete.Enabled = True
                    btnProfile.Enabled = True
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                        btnPaste.Enabled = True
                        miPaste.Enabled = True

                    Else
                        Dim objClipData As New System.Windows.Forms.DataObject()

                        objClipData = ClipboardData()
                        If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If

                ' For this code, open-in-new-tab is off and attachments are on. The check-in group
                ' depends on the item's check-out state.
                Case "FL"
                    miOpenInNewTab.Enabled = False
                    miNewCabFolder.Caption = "New &Folder"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = True

                    miImportDoc.Enabled = True

                    miScanDocs.Enabled = True
                    miSendTo.Enabled = True
                    miSendTo.Enabled = True
                    miAttachment.Enabled = True
                    miSenttoFolder.Enabled = True

                    ' IsCheckOut1 receives the full key and strCheckout. When it returns True,
                    ' check-in and undo check-out are shown and enabled, and rename is blocked.
                    ' Otherwise only check-out is shown and rename is allowed. Both groups are set
                    ' together, so exactly one set of check items is visible after this branch.
                    If IsCheckOut1(Strstring, strCheckout) = True Then
                        miCheckInFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Visibility = BarItemVisibility.Always
                        miCheckOutFile.Visibility = BarItemVisibility.Never

                        miCheckInFile.Enabled = True
                        miUndocheckOut.Enabled = True
                        miRename.Enabled = False
                    Else
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miUndocheckOut.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Always
                        miCheckOutFile.Enabled = True
                        miRename.Enabled = True
                    End If
                    miCut.Enabled = True
                    miCopy.Enabled = True
                    miPaste.Enabled = False
                    miDeletefile.Enabled = True
                    miProfile.Enabled = True
                    ' This is the one place version history is enabled, overriding the reset at
                    ' the top of the method.
                    miVersionHistory.Enabled = True
                    miRecycle_Bin.Enabled = True
                    miCustomField.Enabled = True
                    miRefresh.Enabled = True
                    miRecycle_Bin.Enabled = True
                    ' PanelControl1 is only ever made visible in this method, here and on the "SV"
                    ' folder path.
                    PanelControl1.Visible = True
                    GrpFill.Visible = True
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = True
                    btnScanner.Enabled = True
                    btnCut.Enabled = True
                    btnCopy.Enabled = True
                    btnDelete.Enabled = True
                    btnProfile.Enabled = True
                    btnRecyclebin.Enabled = True
                    ' Paste
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then

                        btnPaste.Enabled = True
                        miPaste.Enabled = True

                    Else
                        Dim objClipData As New System.Windows.Forms.DataObject()

                        objClipData = ClipboardData()
                        If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If

                ' This matches the "SV" folder path in its item actions. New folder, import, scan
                ' and paste are possible, but cut, copy, delete and rename of the item itself are
                ' off.
                Case "DF"

                    miOpenInNewTab.Enabled = True
                    miNewCabFolder.Caption = "New &Folder"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = True

                    miImportDoc.Enabled = True
                    miScanDocs.Enabled = True
                    miSendTo.Enabled = True
                    miAttachment.Enabled = False
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Visibility = BarItemVisibility.Never
                    miProfile.Enabled = True
                    miCut.Enabled = False
                    miCopy.Enabled = False
                    miDeletefile.Enabled = False
                    miRename.Enabled = False
                    miRecycle_Bin.Enabled = True
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = True
                    btnScanner.Enabled = True
                    btnDelete.Enabled = False
                    btnProfile.Enabled = True
                    btnRecyclebin.Enabled = True
                    btnCut.Enabled = False
                    btnCopy.Enabled = False
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                        btnPaste.Enabled = True
                        miPaste.Enabled = True

                    Else
                        Dim objClipData As New System.Windows.Forms.DataObject()

                        objClipData = ClipboardData()
                        If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If

                ' This branch first enables creation, import, scan, delete and profile. It then
                ' narrows that set when the focused node is a cabinet, so the order of the two
                ' blocks matters.
                Case "MS"
                    miOpenInNewTab.Enabled = True
                    miNewCabFolder.Caption = "New &Folder"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = True

                    miImportDoc.Enabled = True
                    miScanDocs.Enabled = True
                    miSendTo.Enabled = True
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = True
                    btnScanner.Enabled = True
                    btnDelete.Enabled = True
                    btnProfile.Enabled = True
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Visibility = BarItemVisibility.Never
                    miRecycle_Bin.Enabled = True
                    'cabinet
                    If trvExplorer.FocusedNode.Tag = "DV" Then
                        miCut.Enabled = False
                        miCopy.Enabled = False
                        btnCut.Enabled = False
                        btnCopy.Enabled = False
                        miImportDoc.Enabled = False
                        miScanDocs.Enabled = False
                        btnAddDocs.Enabled = False
                        btnScanner.Enabled = False
                    Else
                        miCut.Enabled = True
                        miCopy.Enabled = True
                        btnCut.Enabled = True
                        btnCopy.Enabled = True
                    End If
                    ' Delete, rename, send-to-folder and profile stay on whether or not the
                    ' focused node is a cabinet.
                    miDeletefile.Enabled = True
                    miRename.Enabled = True
                    miSenttoFolder.Enabled = True
                    miAttachment.Enabled = False
                    miProfile.Enabled = True

                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                        btnPaste.Enabled = True
                        miPaste.Enabled = True

                    Else

                        Dim objClipData As New System.Windows.Forms.DataObject()

                        objClipData = ClipboardData()
                        If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If
                Case "FL"
                    miOpenInNewTab.Enabled = False
                    miNewCabFolder.Caption = "New &Folder"
                    miNewCabFolder.Enabled = True
                    miBurnCDDVD.Enabled = True

                    miImportDoc.Enabled = True
                    miScanDocs.Enabled = True
                    miSendTo.Enabled = True
                    miSendTo.Enabled = True
                    miAttachment.Enabled = True
                    miSenttoFolder.Enabled = True

                    If IsCheckOut1(Strstring, strCheckout) = True Then
                        miCheckInFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Visibility = BarItemVisibility.Always
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miCheckInFile.Enabled = True
                        miUndocheckOut.Enabled = True
                        miRename.Enabled = False
                    Else
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miUndocheckOut.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Always
                        miCheckOutFile.Enabled = True
                        miRename.Enabled = True
                    End If
                    miCut.Enabled = True
                    miCopy.Enabled = True
                    miPaste.Enabled = False
                    miDeletefile.Enabled = True
                    miProfile.Enabled = True
                    miVersionHistory.Enabled = True
                    miRecycle_Bin.Enabled = True
                    miCustomField.Enabled = True
                    miRefresh.Enabled = True
                    miRecycle_Bin.Enabled = True
                    btnNew.Enabled = True

                    btnAddDocs.Enabled = True
                    btnScanner.Enabled = True
                    btnCut.Enabled = True
                    btnCopy.Enabled = True
                    btnDelete.Enabled = True
                    btnProfile.Enabled = True
                    btnRecyclebin.Enabled = True
                    ' Paste
                    If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then

                        btnPaste.Enabled = True
                        miPaste.Enabled = True

                    Else
                        Dim objClipData As New System.Windows.Forms.DataObject()

                        objClipData = ClipboardData()
                        If objClipData.GetDataPresent(DataFormats.FileDrop) = True Then
                            btnPaste.Enabled = True
                            miPaste.Enabled = True
                        Else
                            btnPaste.Enabled = False
                            miPaste.Enabled = False
                        End If
                    End If

                ' Unknown codes touch only print, close tab and exit, which no other branch sets.
                ' Every other control keeps its earlier state.
                Case Else
                    miPrint.Enabled = True
                    miCloseTab.Enabled = True
                    miExitApp.Enabled = True
            End Select

            ' This runs after every branch. When the selection did not come from a grid click,
            ' open-in-new-tab is disabled even if the branch enabled it, so a branch's True
            ' survives only when blnClickOnGrid is True.
            If blnClickOnGrid = False Then
                miOpenInNewTab.Enabled = False

            End If

        Catch ex As Exception
            ' Exceptions inside the body are swallowed, and the full exception text is shown only
            ' when Show_Error is True. Controls set before the failure keep their new state, and
            ' later ones keep their old state.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

End Class
