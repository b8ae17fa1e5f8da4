' Handles keyboard, click and mouse-up events on the explorer grid (the gvExplorer view inside
' gdExplorer) and previews it for printing. Delete removes the selected grid rows or the focused
' tree node and then refreshes the tree and the tab page. A grid click under a "DV" root looks up
' profile data in Firebird through settab. Mouse-up sorts the bound DataTable by clicking column
' headers. The handlers share blnClickOnGrid, which Click sets and KeyDown reads, and HitPoint,
' which MouseUp stores and Click tests.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic
Imports System.Data
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Repository
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Repository

Partial Public Class clsExplorer

    ''' <summary>
    ''' Ctrl+A has no Exit Sub, so the key still goes through the tab-node lookup and the Delete and
    ''' Enter checks below.
    ''' </summary>
    Private Sub gvExplorer_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gvExplorer.KeyDown
        Try
            If e.KeyCode = Keys.A And e.Control Then  'ctrl+A
                objMain.MenuEnableDisable("MS", "0")
            End If
            ' The tab page's Tag holds a tree node ID. A non-numeric Tag, or an ID with no node,
            ' throws here, and the outer Catch takes it.
            Dim focNode As TreeListNode = trvExplorer.FindNodeByID(CInt(tpExplorer.Tag))
            ' Under an "LC" root, Delete and Enter are ignored, but Ctrl+A has already been
            ' handled above.
            If focNode.RootNode.Tag = "LC" Then Exit Sub
            If e.KeyCode = Keys.Delete Then
                ' Deletion target is chosen in order: selected grid rows first, then the grid if
                ' it was the last thing clicked (blnClickOnGrid), otherwise the focused tree node.
                If gvExplorer.SelectedRowsCount > 0 Then
                    ExpGrid_DeleteFileFolder(gvExplorer)
                    objMain.RefreshTree(trvExplorer.FocusedNode)
                    objMain.FillTabPage()
                ElseIf blnClickOnGrid = True Then
                    ExpGrid_DeleteFileFolder(gvExplorer)
                    objMain.RefreshTree(trvExplorer.FocusedNode)
                    objMain.FillTabPage()
                Else
                    Try
                        ' The parent is captured before the delete, because the focused node is
                        ' the one being removed. Focus and the refresh then move to that parent.
                        Dim pnode As TreeListNode = trvExplorer.FocusedNode.ParentNode
                        objMain.ExpTreeList_DeleteFileFolder()
                        trvExplorer.FocusedNode = pnode
                        objMain.RefreshTree(pnode)
                        objMain.FillTabPage()
                    Catch ex As Exception
                        If Show_Error = True Then MessageBox.Show(ex.ToString)
                    End Try
                End If
            ElseIf e.KeyCode = Keys.Enter Then
                ' Enter reuses the double-click handler and is skipped while blnRenaming is set.
                If Not objMain.blnRenaming Then gdExplorer_DoubleClick(gvExplorer, e)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Every click with a selection sets blnClickOnGrid, which makes a later Delete key act on the
    ''' grid instead of the tree.
    ''' </summary>
    Private Sub gdExplorer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdExplorer.Click
        Dim filid As String
        Dim varpath As String
        Dim k As Integer
        If gvExplorer.SelectedRowsCount > 0 Then
            filid = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)).ToString
            ' Column 6 holds a backslash path whose last segment is tested below.
            varpath = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6)).ToString()
            blnClickOnGrid = True
            Try
                focNode = trvExplorer.FocusedNode
                ' Only nodes under a root tagged "DV" do anything further. The match is on
                ' Tag.ToString, so a Nothing tag throws into the Catch.
                Select Case focNode.RootNode.Tag.ToString
                    Case "DV"
                        If Not gvExplorer.FocusedRowHandle = 0 Then
                            ' For a path like "C:\a\FL12", the last segment is "FL12", its first
                            ' two characters are "FL", and "FL12" is passed to settab. A last
                            ' segment under two characters makes Substring throw, which is caught
                            ' below.
                            If varpath.Substring(varpath.LastIndexOf("\") + 1, 2) = "FL" Then
                                varpath = varpath.Substring(varpath.LastIndexOf("\") + 1)
                                settab(varpath)
                            End If
                        End If
                End Select

            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try
        End If
        Try
            ' HitPoint is the point stored by gdExplorer_MouseUp. If it lies outside any row,
            ' every row from 0 to RowCount-1 is unselected.
            If gvExplorer.CalcHitInfo(HitPoint).InRow = False Then
                For k = 0 To gvExplorer.RowCount - 1
                    gvExplorer.UnselectRow(k)
                Next
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the profile query for one file ID and builds two labels: a fixed "Profile :" caption,
    ''' and lblNew, whose text comes from the query.
    ''' </summary>
    Private Sub settab(ByVal strfileid As String)

        Dim lblNew, lblOld As Label
        Dim cmdAddRec As FbCommand = Nothing
        Dim dtrAddRec As FbDataReader = Nothing
        Try

            lblOld = New Label
            lblNew = New Label
            lblOld.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lblOld.ForeColor = System.Drawing.SystemColors.ControlText
            lblOld.Location = New System.Drawing.Point(16, 16)
            lblOld.Name = "lblOld"
            lblOld.Size = New System.Drawing.Size(88, 16)
            lblOld.Text = "Profile :"

            lblNew.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lblNew.ForeColor = System.Drawing.SystemColors.ControlText
            ' lblNew sits 150 pixels to the right of lblOld, at x = 166.
            lblNew.Location = New System.Drawing.Point(16 + 150, 16)
            lblNew.Name = "lblOld"
            lblNew.Size = New System.Drawing.Size(88, 16)
            cmdAddRec = New FbCommand("select f.fileid,f.profileid,pf.profilename,f.propertyid,pr.propertyname,f.propertyvalue from fileprofile f,profile pf,properties pr where (f.profileid = pf.profileid) And (f.propertyid=pr.propertyid) AND (f.fileid = @fileid)", fbcon)
            ' The file ID is bound as the @fileid parameter rather than joined into the SQL text.
            cmdAddRec.Parameters.Add("@fileid", strfileid)
            dtrAddRec = cmdAddRec.ExecuteReader
            ' Each row overwrites lblNew.Text, so it ends up holding profilename (field 2) from
            ' the last row returned. With no rows it stays empty.
            While dtrAddRec.Read
                lblNew.Text = dtrAddRec.Item(2)
            End While
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' Both objects are checked for Nothing because the constructor or ExecuteReader may
            ' fail before they are assigned.
            If dtrAddRec IsNot Nothing Then dtrAddRec.Close()
            If cmdAddRec IsNot Nothing Then cmdAddRec.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Built-in sorting is turned off, and header clicks instead set DefaultView.Sort on the bound
    ''' DataTable. Every sort string starts with "tag", so rows stay grouped by tag before the
    ''' clicked column is applied.
    ''' </summary>
    Private Sub gdExplorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseUp
        Try
            gvExplorer.Images = objMain.imgUpdoico
            blnDragDrop = True
            gvExplorer.OptionsCustomization.AllowSort = False
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If gvExplorer.CalcHitInfo(New Point(e.X, e.Y)).InColumn = True Then
                    If gvExplorer.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colName" Then
                        ' The three flags always move together: an ascending sort clears all
                        ' three, and a descending sort sets all three. For example, after an
                        ' ascending Name sort, a click on Size finds blnsize False and sorts
                        ' "tag,size desc".
                        If blnname = True Then
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,name "
                            blnname = False
                            blndate = False
                            blnsize = False
                            ' Image 3 marks an ascending column and image 4 a descending one. The
                            ' other two sortable columns get -1 to clear their marks. Column
                            ' indices 0, 4 and 2 are paired with colName, colModifiedDate and
                            ' colSize1 here.
                            gvExplorer.Columns(0).ImageIndex = 3
                            gvExplorer.Columns(4).ImageIndex = -1
                            gvExplorer.Columns(2).ImageIndex = -1
                            gvExplorer.Columns(0).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,name desc"
                            blnname = True
                            blndate = True
                            blnsize = True
                            gvExplorer.Columns(0).ImageIndex = 4
                            gvExplorer.Columns(4).ImageIndex = -1
                            gvExplorer.Columns(2).ImageIndex = -1
                            gvExplorer.Columns(0).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                    ' Each header test is a separate If, so the Name block's changes to the flags
                    ' happen before this test and the size test below are checked.
                    If gvExplorer.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colModifiedDate" Then
                        If blndate = True Then
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,Modified Date "
                            blndate = False
                            blnsize = False
                            blnname = False
                            gvExplorer.Columns(4).ImageIndex = 3
                            gvExplorer.Columns(0).ImageIndex = -1
                            gvExplorer.Columns(2).ImageIndex = -1
                            gvExplorer.Columns(4).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,Modified Date desc"
                            blndate = True
                            blnsize = True
                            blnname = True
                            gvExplorer.Columns(4).ImageIndex = 4
                            gvExplorer.Columns(0).ImageIndex = -1
                            gvExplorer.Columns(2).ImageIndex = -1
                            gvExplorer.Columns(4).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                    If gvExplorer.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colSize1" Then
                        If blnsize = True Then
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,size "
                            blnsize = False
                            blndate = False
                            blnname = False
                            gvExplorer.Columns(2).ImageIndex = 3
                            gvExplorer.Columns(0).ImageIndex = -1
                            gvExplorer.Columns(4).ImageIndex = -1
                            gvExplorer.Columns(2).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdExplorer.DataSource, DataTable).DefaultView.Sort = "tag,size desc"
                            blnsize = True
                            blndate = True
                            blnname = True
                            gvExplorer.Columns(2).ImageIndex = 4
                            gvExplorer.Columns(0).ImageIndex = -1
                            gvExplorer.Columns(4).ImageIndex = -1
                            gvExplorer.Columns(2).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                End If
            End If
            ' The mouse-up position is kept in HitPoint, which gdExplorer_Click uses to decide
            ' whether to clear the row selection.
            blnMouseDown = False
            HitPoint.X = e.X
            HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Public Sub Grid_Print()
        Try
            ' gvExplorer is reassigned to the grid's DefaultView first, so the print options below
            ' apply to the view that the preview renders.
            gvExplorer = CType(gdExplorer.DefaultView, GridView)
            ' Nothing is shown when printing is unavailable; the print options are set only on the
            ' preview path.
            If gdExplorer.IsPrintingAvailable Then
                gvExplorer.OptionsPrint.UsePrintStyles = True
                gvExplorer.OptionsPrint.PrintHorzLines = False
                gvExplorer.OptionsPrint.PrintVertLines = True
                gdExplorer.ShowPreview()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
 
End Class
