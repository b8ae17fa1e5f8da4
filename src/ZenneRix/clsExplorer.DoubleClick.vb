' Handles double-clicks in the explorer grid by branching on the tag of the focused tree node's
' root, then either navigating the tree and grid or opening the file behind the clicked row.
' Navigation keeps a fixed order: FolderGV refills the grid for the node, setObject syncs object
' state, objFillExplorer.treeClickEvent runs the tree-click handling, and
' objMain.FillTabPageCollection rebuilds the tabs. Opening a stored file goes through the shell, a
' PDF preview form or clsCheckinCheckout, then logs an audit event and stamps an access date in
' the Firebird container table over the shared fbcon connection. The shared focNode field carries
' the focused node between these calls. IsFileOpen probes a file for a read lock, and
' CheckoutFileCheck reads a file's checkout flag from the database.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraPrinting
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Globalization.CultureInfo
Imports System.Drawing
Imports System.Drawing.Color
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList
Imports System.IO
Imports System.Windows.Forms
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid.Columns
Imports System.ComponentModel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Management
Imports DevExpress.XtraNavBar
Imports Microsoft.Win32

Partial Public Class clsExplorer

#Region "Declarations"

#Region "Objects"
#End Region
#Region "Point and Rectangle variables"
#End Region

#End Region

#Region "Events"

#Region "gvExplorer_DoubleClick"
    ''' <summary>
    ''' Errors anywhere in the handler are caught at the end, and objMain.preNode is then set to
    ''' whichever node is focused. An early Return skips the menu update and the preNode assignment.
    ''' </summary>
    Public Sub gdExplorer_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles gdExplorer.DoubleClick
        Try
            ' Only a hit inside a grid row is acted on. Clicks on headers or empty space skip
            ' straight to the preNode update.
            If (Me.gvExplorer.CalcHitInfo(HitPoint).InRow) Then
                ' focNode is a shared field, so the calls below read it. Its root's tag picks the
                ' branch. "LC" rows are driven by the filesystem path in column 6, while "DV" and
                ' "SV" rows are driven by an ID in column 0. Any other root tag skips to the menu
                ' update.
                focNode = Me.trvExplorer.FocusedNode
                Select Case focNode.RootNode.Tag.ToString
                    Case "LC"
                        ' Column 6 holds the path. strLocalPath is later cut to its last segment, so
                        ' "C:\A\B" becomes "B".
                        Dim strLocalPath As String = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6)).ToString
                        ' The row's path is launched only if it names an existing file. Folders
                        ' skip this step. Execution carries on into the navigation below even
                        ' after a file has been launched.
                        If System.IO.File.Exists(strLocalPath) Then
                            Try
                                System.Diagnostics.Process.Start(strLocalPath)
                            Catch exc As Exception
                                ' The Open With fallback runs only when the message text matches
                                ' exactly (Windows' no association, or Mono's refusal of a file it
                                ' cannot run). Any other failure is swallowed silently.
                                If exc.Message = "No application is associated with the specified file for this operation" OrElse exc.Message = "Access denied" Then
                                    ' Passing True as the wait argument blocks the UI thread until
                                    ' the Open With dialog closes.
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strLocalPath, AppWinStyle.NormalFocus, True)
                                End If
                            End Try

                        End If
                        ' When the focused node is the root itself, the grid is refilled from the
                        ' row's Name column. No setObject or treeClickEvent call is made in this
                        ' case.
                        If focNode.Level = 0 Then
                            objFillExplorer.FolderGV(focNode, Me.gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")).ToString)
                            objMain.FillTabPageCollection()
                        Else
                            ' Deeper nodes branch on their own tag. "DT" and "MD" run identical
                            ' steps, and "MC" repeats them below level 1.
                            Select Case focNode.Tag.ToString
                                Case "DT"
                                    Dim myOldCursor As Cursor
                                    myOldCursor = Cursor.Current
                                    Cursor.Current = Cursors.WaitCursor
                                    ' Row handle 0 is treated as the link to the parent. Focus
                                    ' moves up one tree level, and focNode is read again after
                                    ' setObject so that treeClickEvent sees the parent. For
                                    ' example, from a level-2 folder, double-clicking the first
                                    ' row focuses its level-1 node.
                                    If gvExplorer.FocusedRowHandle = 0 Then
                                        Me.trvExplorer.SetFocusedNode(focNode.ParentNode)

                                        setObject()
                                        focNode = Me.trvExplorer.FocusedNode
                                        objFillExplorer.treeClickEvent()
                                    Else
                                        ' Any other row opens the child folder. Only the last
                                        ' segment of its path is passed to FolderGV.
                                        strLocalPath = Path.GetFileName(strLocalPath)
                                        FolderGV(focNode, strLocalPath)
                                        setObject()
                                        objFillExplorer.treeClickEvent()
                                    End If
                                    objMain.FillTabPageCollection()
                                    Cursor.Current = myOldCursor
                                ' Follows the same steps as "DT": row 0 goes to the parent, and
                                ' other rows open the child folder by its last path segment.
                                Case "MD"
                                    Dim myOldCursor As Cursor
                                    myOldCursor = Cursor.Current
                                    Cursor.Current = Cursors.WaitCursor
                                    If gvExplorer.FocusedRowHandle = 0 Then
                                        Me.trvExplorer.SetFocusedNode(focNode.ParentNode)
                                        setObject()
                                        focNode = Me.trvExplorer.FocusedNode
                                        objFillExplorer.treeClickEvent()
                                    Else
                                        strLocalPath = Path.GetFileName(strLocalPath)
                                        FolderGV(focNode, strLocalPath)
                                        setObject()
                                        objFillExplorer.treeClickEvent()
                                    End If
                                    objMain.FillTabPageCollection()
                                    Cursor.Current = myOldCursor
                                Case "MC"
                                    ' At level 1 the whole untrimmed path from column 6 goes to
                                    ' FolderGV, and the tab pages are not rebuilt. Deeper levels
                                    ' use the same rule as "DT", where row 0 means parent.
                                    If focNode.Level = 1 Then
                                        Dim myOldCursor As Cursor
                                        myOldCursor = Cursor.Current
                                        Cursor.Current = Cursors.WaitCursor
                                        FolderGV(focNode, strLocalPath)
                                        setObject()
                                        objFillExplorer.treeClickEvent()
                                        Cursor.Current = myOldCursor
                                    Else
                                        Dim myOldCursor As Cursor
                                        myOldCursor = Cursor.Current
                                        Cursor.Current = Cursors.WaitCursor

                                        If gvExplorer.FocusedRowHandle = 0 Then
                                            Me.trvExplorer.SetFocusedNode(focNode.ParentNode)
                                            setObject()

                                            focNode = Me.trvExplorer.FocusedNode
                                            objFillExplorer.treeClickEvent()
                                        Else
                                            strLocalPath = Path.GetFileName(strLocalPath)
                                            FolderGV(focNode, strLocalPath)
                                            setObject()
                                            objFillExplorer.treeClickEvent()
                                        End If
                                        objMain.FillTabPageCollection()
                                        Cursor.Current = myOldCursor
                                    End If
                                Case "MN"
                                    ' "MN" and "MWN" recognise the parent row by a Name of "..",
                                    ' compared without regard to case, rather than by row handle
                                    ' 0. They move up through objMain's tree and refresh with
                                    ' FillTabPage instead of FillTabPageCollection.
                                    If StrComp(Me.gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")).ToString, "..", vbTextCompare) = 0 Then
                                        objMain.trvExplorer.SetFocusedNode(objMain.trvExplorer.FocusedNode.ParentNode)
                                        objMain.FillTabPage()

                                    Else
                                        Dim myOldCursor As Cursor
                                        myOldCursor = Cursor.Current
                                        Cursor.Current = Cursors.WaitCursor

                                        ' A row other than ".." opens the child by the last
                                        ' segment of its path. The grid, object state, tree
                                        ' handling and tabs are then refreshed in the usual order.
                                        strLocalPath = Path.GetFileName(strLocalPath)
                                        FolderGV(focNode, strLocalPath)
                                        setObject()
                                        objFillExplorer.treeClickEvent()
                                        objMain.FillTabPageCollection()
                                        Cursor.Current = myOldCursor
                                    End If
                                Case "MWN"
                                    ' Same as "MN": a ".." row climbs one level through objMain,
                                    ' and any other row opens the child by its last path segment.
                                    If StrComp(Me.gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")).ToString, "..", vbTextCompare) = 0 Then
                                        objMain.trvExplorer.SetFocusedNode(objMain.trvExplorer.FocusedNode.ParentNode)
                                        objMain.FillTabPage()

                                    Else
                                        Dim myOldCursor As Cursor
                                        myOldCursor = Cursor.Current
                                        Cursor.Current = Cursors.WaitCursor

                                        strLocalPath = Path.GetFileName(strLocalPath)
                                        FolderGV(focNode, strLocalPath)
                                        setObject()
                                        objFillExplorer.treeClickEvent()
                                        objMain.FillTabPageCollection()
                                        Cursor.Current = myOldCursor
                                    End If

                            End Select
                        End If
                    Case "DV", "SV"
                        ' For these roots, column 0 holds the ID used for folder navigation.
                        ' Column 6 holds a backslash-separated path whose last segment identifies
                        ' the entry.
                        Dim strFlID As String = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)).ToString
                        Dim strFlPath As String = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6)).ToString
                        ' At root level the grid is refilled from the row's ID, not from its name
                        ' or path.
                        If focNode.Level = 0 Then
                            Dim myOldCursor As Cursor
                            myOldCursor = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            FolderGV(focNode, strFlID)
                            setObject()
                            objFillExplorer.treeClickEvent()
                            objMain.FillTabPageCollection()
                            Cursor.Current = myOldCursor
                        Else
                            ' Row 0 moves to the parent here too, but treeClickEvent runs before
                            ' focNode is read again. This is the reverse of the order used in the
                            ' "LC" branch.
                            If gvExplorer.FocusedRowHandle = 0 Then
                                Me.trvExplorer.SetFocusedNode(focNode.ParentNode)
                                setObject()
                                objFillExplorer.treeClickEvent()
                                focNode = Me.trvExplorer.FocusedNode
                                objMain.FillTabPageCollection()
                            Else
                                Dim myOldCursor As Cursor
                                myOldCursor = Cursor.Current
                                Cursor.Current = Cursors.WaitCursor
                                ' The first two characters of the path's last segment decide
                                ' between a file and a folder. For example, "\X\FL12" yields "FL",
                                ' so the row is handled as a file. Any other prefix is navigated
                                ' into by ID. A last segment shorter than two characters makes
                                ' Substring throw, and the outer Catch takes over.
                                If (strFlPath.Substring(strFlPath.LastIndexOf("\") + 1, 2) = "FL") Then
                                    ' A file not checked out is opened from its stored copy. A
                                    ' checked-out file is opened from the checkout folder in the
                                    ' Else branch.
                                    If CheckoutFileCheck(strFlPath.Substring(strFlPath.LastIndexOf("\") + 1)) = False Then
                                        Dim strPathParts() As String
                                        ' GetPath's result is split on ">". Part 0 names the
                                        ' stored copy under strMainPath and is used by both roots.
                                        ' Part 1 names the checked-out copy and is used only in
                                        ' the checked-out branch.
                                        strPathParts = GetPath(strFlPath.Substring(strFlPath.LastIndexOf("\") + 1), Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), 0, Nothing).Split(">")
                                        Dim strFileType As String = Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name")
                                        ' The extension comes from the last dot in Name, so
                                        ' "plan.v2.pdf" gives ".pdf" and a name with no dot gives
                                        ' "". It is appended to the stored name to form the real
                                        ' file name.
                                        If InStr(strFileType, ".") > 0 Then
                                            strFileType = strFileType.Substring(strFileType.LastIndexOf("."))
                                        Else
                                            strFileType = ""
                                        End If

                                        ' The check runs for both roots, so an "SV" file must also
                                        ' exist under strMainPath before it is downloaded. If it
                                        ' is missing, the message is shown and the handler
                                        ' returns.
                                        If System.IO.File.Exists(strMainPath & "\" & strPathParts(0) & strFileType) = False Then
                                            XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Return
                                        End If
                                        If focNode.RootNode.Tag = "DV" Then
                                            ' The "DV" root opens with checkout only when the
                                            ' OpenCheckout setting is exactly "True" and
                                            ' objMain.blnOpenFilwithCheckout is set. The "SV" root
                                            ' needs only the setting. The operator And evaluates
                                            ' both sides.
                                            If getXml("OpenCheckout") = "True" And objMain.blnOpenFilwithCheckout = True Then 'Open File with Checkout
                                                Dim objCheckinCheckOut As New clsCheckinCheckout
                                                ' InStr's position is used as a Boolean: any nonzero
                                                ' position counts as true. The extension is added to
                                                ' the Path column only when Name has a dot.
                                                If InStr(strFileType, ".") Then
                                                    objCheckinCheckOut.EditFile(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Path") & strFileType, Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), False)
                                                Else
                                                    objCheckinCheckOut.EditFile(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Path"), Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), False)
                                                End If
                                                objMain.FillTabPage()
                                                objCheckinCheckOut = Nothing
                                            Else
                                                If InStr(strFileType, ".") > 0 Then
                                                    ' The choice of PDF preview depends on a non-null
                                                    ' Thumbnail cell and the useDVPDFView flag, not on
                                                    ' the extension. Any other file is launched through
                                                    ' the shell.
                                                    If Not Me.gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Thumbnail") Is DBNull.Value AndAlso useDVPDFView = True Then
                                                        Dim obj As frmPreviewPdf
                                                        Try
                                                            obj = New frmPreviewPdf(strMainPath & "\" & strPathParts(0) & strFileType, 0, False, False, False)
                                                            obj.ShowDialog()
                                                        Catch ex As Exception
                                                            ' A failure while building or showing the preview is
                                                            ' not reported; optimizeMemory runs instead.
                                                            optimizeMemory()
                                                        End Try
                                                        obj.Dispose()
                                                    Else
                                                        ' File.SetAttributes replaces all of the stored
                                                        ' copy's attributes with ReadOnly before it is
                                                        ' opened.
                                                        File.SetAttributes(strMainPath & "\" & strPathParts(0) & strFileType, FileAttributes.ReadOnly)
                                                        Try
                                                            System.Diagnostics.Process.Start(strMainPath & "\" & strPathParts(0) & strFileType)
                                                        Catch exc As Exception
                                                            If exc.Message = "No application is associated with the specified file for this operation" OrElse exc.Message = "Access denied" Then
                                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & strPathParts(0) & strFileType, AppWinStyle.NormalFocus, True)
                                                            End If
                                                        End Try
                                                    End If
                                                Else
                                                    ' A file without an extension goes straight to the
                                                    ' Open With dialog, after the same read-only
                                                    ' marking.
                                                    File.SetAttributes(strMainPath & "\" & strPathParts(0), FileAttributes.ReadOnly)
                                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & strPathParts(0), AppWinStyle.NormalFocus, True)
                                                End If
                                                ' The export event is logged once the file has been
                                                ' handed to a viewer, even if the launch failed and
                                                ' its error was swallowed.
                                                AddEvent(strFlPath.Substring(strFlPath.LastIndexOf("\") + 1), AuditEvent.FileExport, Nothing, False)
                                                Dim cmdAudittr As New FbCommand
                                                ' The command reuses the shared fbcon connection,
                                                ' which must already be open. If it is not,
                                                ' ExecuteNonQuery throws into the outer Catch.
                                                cmdAudittr.Connection = fbcon
                                                ' The timestamp comes from the server, not the
                                                ' client clock. It is written with the invariant
                                                ' culture's separators, whatever the client's
                                                ' regional settings.
                                                ' Both FILENAME and FILEID must match, otherwise no
                                                ' row is updated.
                                                cmdAudittr.CommandText = "update container set FILEACCESSEDDATE = '" & GetServerDateTime(Nothing).ToString("MM/dd/yyyy H:mm:ss", InvariantCulture) & "' where FILENAME = @FILENAME AND FILEID = @FILEID"
                                                ' Name is converted with CStr so the parameter
                                                ' carries a string. FILEID is the same last path
                                                ' segment that was checked for "FL".
                                                cmdAudittr.Parameters.Add(New FbParameter("@FILENAME", CStr(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"))))
                                                cmdAudittr.Parameters.Add(New FbParameter("@FILEID", strFlPath.Substring(strFlPath.LastIndexOf("\") + 1)))
                                                cmdAudittr.ExecuteNonQuery()
                                                cmdAudittr.Dispose()
                                            End If
                                        ElseIf focNode.RootNode.Tag = "SV" Then
                                            If getXml("OpenCheckout") = "True" Then 'Open File with Checkout
                                                Dim objCheckinCheckOut As New clsCheckinCheckout
                                                If InStr(strFileType, ".") Then
                                                    objCheckinCheckOut.EditFile(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Path") & strFileType, Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), False)
                                                Else
                                                    objCheckinCheckOut.EditFile(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Path"), Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), False)
                                                End If
                                                objMain.FillTabPage()
                                                objCheckinCheckOut = Nothing
                                            Else
                                                ' clsFS is a shared field and is replaced on each
                                                ' open. The stored file is downloaded into a fixed
                                                ' subfolder of the user's temp directory. If the
                                                ' download reports failure, the message is shown and
                                                ' the handler returns.
                                                clsFS = New clsFileServer
                                                clsFS.blnAskOWMsg = False
                                                If clsFS.DoAction(clsFileServer.Action.Download, strPathParts(0) & strFileType, Path.GetTempPath & "Melranex\" & strPathParts(0) & strFileType, Nothing) = False Then
                                                    XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Return
                                                End If
                                                ' The downloaded copy is checked once more. If it is
                                                ' absent, the same message is shown and the handler
                                                ' returns, with no audit entry.
                                                If System.IO.File.Exists(Path.GetTempPath & "Melranex\" & strPathParts(0) & strFileType) Then
                                                    If InStr(strFileType, ".") Then
                                                        Try
                                                            ' The Catch here wraps both the preview and
                                                            ' Process.Start. Any exception falls back to Open
                                                            ' With, unlike the "DV" branch, which does so only
                                                            ' for two exact message texts.
                                                            If Not Me.gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Thumbnail") Is DBNull.Value AndAlso useDVPDFView = True Then
                                                                Dim obj As frmPreviewPdf
                                                                Try
                                                                    obj = New frmPreviewPdf(Path.GetTempPath & "Melranex\" & strPathParts(0) & strFileType, 0, False, True, False)
                                                                    obj.ShowDialog()
                                                                Catch ex As Exception
                                                                    optimizeMemory()
                                                                End Try
                                                                ' Dispose runs after the inner Try whether or not
                                                                ' the preview was shown.
                                                                obj.Dispose()
                                                            Else
                                                                System.Diagnostics.Process.Start(Path.GetTempPath & "Melranex\" & strPathParts(0) & strFileType)
                                                            End If
                                                        Catch exc As Exception
                                                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & Path.GetTempPath() & "Melranex\" & strPathParts(0) & strFileType, AppWinStyle.NormalFocus, True)
                                                        End Try
                                                    Else
                                                        ' A downloaded file without an extension goes
                                                        ' straight to the Open With dialog.
                                                        Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & Path.GetTempPath() & "Melranex\" & strPathParts(0) & strFileType, AppWinStyle.NormalFocus, True)
                                                    End If
                                                    ' The audit entry and access-date stamp match the
                                                    ' "DV" branch. They are written only when the temp
                                                    ' copy exists.
                                                    AddEvent(strFlPath.Substring(strFlPath.LastIndexOf("\") + 1), AuditEvent.FileExport, Nothing, False)
                                                    Dim cmdAudittr As New FbCommand
                                                    cmdAudittr.Connection = fbcon
                                                    cmdAudittr.CommandText = "update container set FILEACCESSEDDATE = '" & GetServerDateTime(Nothing).ToString("MM/dd/yyyy H:mm:ss", InvariantCulture) & "' where FILENAME = @FILENAME AND FILEID = @FILEID"
                                                    cmdAudittr.Parameters.Add(New FbParameter("@FILENAME", CStr(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"))))
                                                    cmdAudittr.Parameters.Add(New FbParameter("@FILEID", strFlPath.Substring(strFlPath.LastIndexOf("\") + 1)))
                                                    cmdAudittr.ExecuteNonQuery()
                                                    cmdAudittr.Dispose()
                                                Else
                                                    XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Return
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' An empty or missing CheckoutPath setting falls back to
                                        ' Melranex under the user's Documents folder.
                                        Dim strCheckOutPath As String = getXml("CheckoutPath")
                                        'File is checked out to the user.
                                        Dim strPathParts() As String
                                        strPathParts = GetPath(strFlPath.Substring(strFlPath.LastIndexOf("\") + 1), Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), 0, Nothing).Split(">")
                                        ' When Name has an extension, the checked-out copy is
                                        ' launched. Without one, only Open With is offered.
                                        If InStr(Me.gvExplorer.GetDataRow(gvExplorer.FocusedRowHandle)("Name"), ".") Then
                                            If strCheckOutPath = "" Or strCheckOutPath Is Nothing Then
                                                ' The default-folder launch has no existence check
                                                ' and no local Catch. A missing file raises into the
                                                ' outer handler.
                                                Process.Start(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex\" & strPathParts(1))
                                            Else
                                                ' Under a configured checkout folder, a missing copy
                                                ' produces two messages joined by a newline instead
                                                ' of an exception.
                                                If File.Exists(strCheckOutPath & "\" & strPathParts(1)) Then
                                                    Try
                                                        Process.Start(strCheckOutPath & "\" & strPathParts(1))
                                                    Catch exc As Exception
                                                        If exc.Message = "No application is associated with the specified file for this operation" OrElse exc.Message = "Access denied" Then
                                                            ' As in the "LC" branch, Open With is offered only
                                                            ' for the two exact error texts.
                                                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strCheckOutPath & "\" & strPathParts(1), AppWinStyle.NormalFocus, True)
                                                        End If
                                                    End Try
                                                Else
                                                    XtraMessageBox.Show(Message("A181") & vbNewLine & Message("A182"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If
                                            End If
                                        Else
                                            If strCheckOutPath = "" Or strCheckOutPath Is Nothing Then
                                                ' For an extensionless checked-out file, the Open
                                                ' With dialog targets either the default folder
                                                ' under Documents or the configured folder.
                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex\" & strPathParts(1), AppWinStyle.NormalFocus, True)
                                            Else
                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strCheckOutPath & "\" & strPathParts(1), AppWinStyle.NormalFocus, True)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' A last path segment not starting with "FL" is treated as a
                                    ' folder and opened by the ID from column 0.
                                    FolderGV(focNode, strFlID)
                                    setObject()
                                    objFillExplorer.treeClickEvent()
                                    objMain.FillTabPageCollection()
                                End If
                                ' The cursor saved at the start of this branch is restored after
                                ' both the file and the folder paths.
                                Cursor.Current = myOldCursor
                            End If
                        End If
                End Select
                ' Menus are enabled for the tag of the node now focused. After moving up a level,
                ' this is the parent's tag.
                objMain.MenuEnableDisable(trvExplorer.FocusedNode.Tag, "0")
            End If
        Catch ex As Exception
            ' Errors are reported only when Show_Error is set. Otherwise the double-click silently
            ' does nothing more.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
        ' This runs after the Try, so even a caught error still records the focused node. A Return
        ' inside the handler skips it.
        objMain.preNode = Me.trvExplorer.FocusedNode
    End Sub
#End Region

#Region "Check File Open"
    ''' <summary>
    ''' Reports whether another process holds the file by trying to open it with a read lock through
    ''' a free legacy file number. The name is passed ByRef but never changed.
    ''' </summary>
    Function IsFileOpen(ByRef filename As String) As Boolean
        ' With Resume Next in effect, errors from FileOpen or FileClose do not stop execution and
        ' stay in Err until it is read below.
        On Error Resume Next    ' Enable error-handling routine

        Dim filenum As Short, errnum As Short

        ' Try to open the file and gain a lock.
        filenum = FreeFile()    ' Get a free file number
        ' Attempt to open the file and lock it.
        FileOpen(filenum, filename, OpenMode.Input, _
            OpenAccess.Default, OpenShare.LockRead)

        ' Close the file, which clears the error if we got the lock.
        FileClose(filenum)

        ' Save the error number that occurred.
        errnum = Err.Number

        ' Turn error handling back on.
        On Error GoTo 0 ' Don't use RESUME NEXT after this point

        ' Check for which error occurred.
        Select Case errnum

            ' No error occurred.
            ' File is NOT already open by another user.
            Case 0
                ' The open succeeded, so no other process held a conflicting lock.
                Return False

                ' Error number for "Permission Denied."
                ' File is already opened by another user.
            Case 75
                ' VB runtime error 75 is the path/file access error, which is read here as the
                ' file being in use.
                Return True

            ' VB runtime error 53 is "file not found", which counts as not open.
            Case 53
                Return False

            ' Any other error number leaves the function with Boolean's default of False.
            Case Else
                ' Turn error handling back on.
                On Error GoTo 0

        End Select
    End Function
#End Region

#Region "Check if is already checked out"
    ''' <summary>
    ''' Returns True only when the first readable CHECKOUTFLG for the ID is "1", and False when it
    ''' is "0". Other flag values move on to the next row. No matching row, or an error, ends the
    ''' function with the default False, which callers read as not checked out.
    ''' </summary>
    Public Function CheckoutFileCheck(ByVal strFlID As String) As Boolean
        Try
            ' The ID is passed as a parameter, and the Using blocks release the command and reader
            ' even on an early Return.
            Using cmdCheck As New FbCommand("select CHECKOUTFLG from CONTAINER where FILEID = @FILEID", fbcon)
                cmdCheck.Parameters.Add(New FbParameter("@FILEID", strFlID))
                Using dr As FbDataReader = cmdCheck.ExecuteReader
                    While dr.Read
                        If dr("CHECKOUTFLG") = "0" Then
                            Return False
                        ElseIf dr("CHECKOUTFLG") = "1" Then
                            Return True
                        End If
                    End While
                End Using
            End Using
        Catch ex As Exception
            ' After the optional error message, the function returns False, so the double-click
            ' handler opens the stored copy as if the file were not checked out.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function
#End Region

#End Region

End Class
