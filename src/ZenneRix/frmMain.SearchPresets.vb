' Implements search-set and copy-out actions on the main form. DefaultSearchSet builds a new
' search form and fills it with one of the built-in presets. SetProfileSearch then fills that same
' form's profile criteria from the database, so DefaultSearchSet must run before it. The
' folder-dialog handler copies the selected grid rows to a chosen folder, first counting their
' items to size a progress bar. setFocus moves the grid focus to the row of the current task.
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports Scripting
Imports FirebirdSql.Data.Firebird
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'to identify tasks clicked from grid view


    'PURPOSE : TO SET DEFAULT VALUES FOR STANDARD SEARCH SETS
    Private Sub DefaultSearchSet(ByVal strSSno As String)
        ' Fills a freshly created search form from a numbered preset. The negative strings "-1" to
        ' "-6" select built-in presets. Any other number is still passed to the constructor as a
        ' short, but only the shared settings after the If block are then applied.
        Try
            ' CShort throws on a value that is not a number or does not fit in a short. That
            ' exception is caught below, and fobjSearch is left unassigned for this call.
            fobjSearch = New frmSearch("", True, "", CShort(strSSno))
            'setting the radio button option for all option files
            fobjSearch.rbtnOpt.SelectedIndex = 0
            'setting the check boxes for name and description
            fobjSearch.cbkFileName.Checked = True
            fobjSearch.cbkDescription.Checked = True
            fobjSearch.cbkContent.Checked = False
            fobjSearch.cbkVersionNote.Checked = False

            fobjSearch.strFolPath = ""

            ' Preset -1 turns off the date, owner, version and size filters and enables only the
            ' checked-by filter. Both date pickers are left at the current time.
            If strSSno = "-1" Then
                fobjSearch.strUID = ""
                fobjSearch.cmbDate.Text = ""
                fobjSearch.dtpFrom.DateTime = Date.Now
                fobjSearch.dtpThrough.DateTime = Date.Now
                fobjSearch.blnChkby = True
                fobjSearch.blnDate = False
                fobjSearch.blnOwner = False
                fobjSearch.blnVer = False
                fobjSearch.blnSize = False
            ElseIf strSSno = "-2" Then
                ' Preset -2 searches by modified date over the last 15 days. If it is now day 20
                ' at 10:00, the range runs from day 5 at 10:00 to now. spnDays mirrors that same
                ' 15-day span.
                fobjSearch.strCkby = ""
                fobjSearch.cmbDate.Text = "FILEMODIFIEDDATE"
                fobjSearch.strDateCon = "FILEMODIFIEDDATE"
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
                fobjSearch.dtpFrom.DateTime = DateAdd(DateInterval.Day, -15, Date.Now)
                fobjSearch.dtpThrough.DateTime = Date.Now
                fobjSearch.blnChkby = False
                fobjSearch.blnDate = True
                fobjSearch.blnOwner = True
                fobjSearch.blnVer = False
                fobjSearch.spnDays.Value = 15
            ElseIf strSSno = "-3" Then
                fobjSearch.strCkby = ""
                fobjSearch.cmbDate.Text = "FILECREATEDDATE"
                fobjSearch.strDateCon = "FILECREATEDDATE"
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
                ' Taking only the date part drops the time of day, so
                ' the range covers today from midnight (14:30 becomes 00:00 of the same day).
                fobjSearch.dtpFrom.DateTime = DateAdd(DateInterval.Day, 0, Date.Now).Date
                fobjSearch.dtpThrough.DateTime = Date.Now.Date
                fobjSearch.blnChkby = False
                fobjSearch.blnDate = True
                fobjSearch.blnOwner = True
                fobjSearch.blnVer = False
                fobjSearch.spnDays.Value = 0
            ElseIf strSSno = "-4" Then
                ' Preset -4 sets both ends of the created-date range to exactly one day before the
                ' current moment. spnDays shows 1.
                fobjSearch.strCkby = ""
                fobjSearch.cmbDate.Text = "FILECREATEDDATE"
                fobjSearch.strDateCon = "FILECREATEDDATE"
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
                fobjSearch.dtpFrom.DateTime = DateAdd(DateInterval.Day, -1, Date.Now)
                fobjSearch.dtpThrough.DateTime = DateAdd(DateInterval.Day, -1, Date.Now)
                fobjSearch.blnChkby = False
                fobjSearch.blnDate = True
                fobjSearch.blnOwner = True
                fobjSearch.blnVer = False
                fobjSearch.spnDays.Value = 1
            ElseIf strSSno = "-5" Then
                ' Preset -5 searches by created date from six days ago up to now. Preset -6 below
                ' does the same by modified date over seven days.
                fobjSearch.strCkby = ""
                fobjSearch.cmbDate.Text = "FILECREATEDDATE"
                fobjSearch.strDateCon = "FILECREATEDDATE"
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
                fobjSearch.dtpFrom.DateTime = DateAdd(DateInterval.Day, -6, Date.Now)
                fobjSearch.dtpThrough.DateTime = Date.Now
                fobjSearch.blnChkby = False
                fobjSearch.blnDate = True
                fobjSearch.blnOwner = True
                fobjSearch.blnVer = False
                fobjSearch.spnDays.Value = 6
            ElseIf strSSno = "-6" Then
                fobjSearch.strCkby = ""
                fobjSearch.cmbDate.Text = "FILEMODIFIEDDATE"
                fobjSearch.strDateCon = "FILEMODIFIEDDATE"
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
                fobjSearch.dtpFrom.DateTime = DateAdd(DateInterval.Day, -7, Date.Now)
                fobjSearch.dtpThrough.DateTime = Date.Now
                fobjSearch.blnChkby = False
                fobjSearch.blnDate = True
                fobjSearch.blnOwner = True
                fobjSearch.blnVer = False
                fobjSearch.spnDays.Value = 7
            End If

            ' These settings apply whatever preset was chosen: no size filter, empty search text,
            ' the first version option, and simple (non-advanced) search mode.
            fobjSearch.blnSize = False
            fobjSearch.cmbSize.Text = ""
            fobjSearch.spnSize.Text = "1"
            fobjSearch.tbxSearchText.Text = ""
            fobjSearch.rbtnVersion.SelectedIndex = 0

            fobjSearch.blnAdvSearch = False

            ' Clears the form-level grouping flag, so results from a preset are not shown grouped.
            blnGroupDisp = False
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    'PURPOSE : TO DISPLAY THE PROFILE SEARCH IN SEARCH SET FORM
    Private Sub SetProfileSearch(ByVal ssno As Long)
        ' Reads every SSPROFILE row for the search set into fobjSearch, so DefaultSearchSet must
        ' have created that form first. The first row decides which profile is shown. Each row,
        ' including the first, becomes one criteria line.
        Try

            Dim fbcomm As New FbCommand
            fbcomm.Connection = fbcon
            ' The set number is joined into the SQL text. Because it is a Long, only a number can
            ' reach the query.
            fbcomm.CommandText = "select * from SSPROFILE where SSNO =" & ssno
            Dim fbread As FbDataReader = fbcomm.ExecuteReader()

            Dim fbrscomm As New FbCommand
            fbrscomm.Connection = fbcon
            Dim fbrsread As FbDataReader
            Dim prfid As Integer
            Dim cnt As Integer = 0
            Try
            While fbread.Read
                ' The profile is looked up only once, from the first row. Later rows are assumed
                ' to belong to the same profile, and their PROFILEID is never read.
                If cnt = 0 Then
                    prfid = CInt(fbread("PROFILEID"))
                    fbrscomm.CommandText = "Select PROFILENAME,PROFILEID from PROFILE WHERE PROFILEID = " & prfid
                    fbrsread = fbrscomm.ExecuteReader()
                    fbrsread.Read()
                    fobjSearch.cmbProfile.Properties.Items.Add(New DataItem(CStr(fbrsread("PROFILENAME")), CStr(fbrsread("PROFILEID")), Nothing))
                    fobjSearch.cmbProfile.Text = CStr(fbrsread("PROFILENAME"))
                    ' FillPropfile runs before any cell is written. The loop then overwrites row
                    ' cnt of GridViewProp in columns 0, 4 and 2 with the property id, condition
                    ' and value.
                    fobjSearch.FillPropfile(prfid)
                    fbrsread.Close()
                End If

                fobjSearch.GridViewProp.SetRowCellValue(cnt, fobjSearch.GridViewProp.Columns(0), fbread("PROPERTYID"))
                fobjSearch.GridViewProp.SetRowCellValue(cnt, fobjSearch.GridViewProp.Columns(4), fbread("CONDITION"))
                fobjSearch.GridViewProp.SetRowCellValue(cnt, fobjSearch.GridViewProp.Columns(2), fbread("VAL"))
                cnt = cnt + 1
            End While
            Finally
                ' fbrsread stays Nothing when the set has no profile rows. The check covers that
                ' case and also closes the lookup reader if an error stopped the loop before it
                ' was closed.
                If fbrsread IsNot Nothing AndAlso Not fbrsread.IsClosed Then fbrsread.Close()
                fbread.Close()
            End Try

            fbcomm.Dispose()
            fbrscomm.Dispose()

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    '**********************copy folders from search result to device or network path***************
    Private Sub mi_popFolderDlg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_popFolderDlg.ItemClick
        ' Copies the selected search results (folders and files) to a folder the user picks, with
        ' a progress window sized to the total number of items.
        Dim objSelrows As System.Array
        Dim folderDlg As New System.Windows.Forms.FolderBrowserDialog
        Dim objfilestat As frmProgress = Nothing
        Try
            Dim i As Int16
            Dim intFolFileCount As Integer
            Dim strFilePath As String
            Dim strDestFolder As String
            objSelrows = gvActiveView.GetSelectedRows()
            blnFileExpError = False

            ' With exactly one row selected, i is still 0 here, so the first selected row's path
            ' is read. Its last segment is converted by getFolderId when it starts with "DR".
            If objSelrows.Length = 1 Then
                strFilePath = gvActiveView.GetDataRow(objSelrows(i))("Path").ToString
                strFilePath = strFilePath.Substring(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.LastIndexOf("\") + 1)
                If strFilePath.Substring(0, 2) = "DR" Then
                    strFilePath = getFolderId(strFilePath)
                End If
            End If

            Dim windowId As Integer = Me.Handle.ToInt32()
            ' BrowseForFolder returns Nothing when the user cancels. The handler then leaves
            ' before the wait cursor or progress window appear.
            strDestFolder = BrowseForFolder(windowId, strDPETitle, True, False)
            If strDestFolder Is Nothing Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            objfilestat = New frmProgress(False)
            fileCount = 0
            ' First pass, counting only. A row counts as a folder when its path starts with "DR"
            ' or its last segment starts with "FD"; GetFileCount is called for each such folder.
            ' Rows whose last segment starts with "FL" add one each to intFolFileCount. Rows with
            ' a DBNull path are skipped.
            For i = 0 To objSelrows.Length - 1
                If gvActiveView.GetDataRow(objSelrows(i))("Path") IsNot DBNull.Value Then
                    If gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.Substring(0, 2) = "DR" Or gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.Substring(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then

                        If gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.Substring(0, 2) = "DR" Then
                            ' "DR" paths are rewritten through getFolderId directly in the grid's
                            ' data row. The second loop therefore usually sees the converted path.
                            gvActiveView.GetDataRow(objSelrows(i))("Path") = getFolderId(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString)
                        End If

                        strFilePath = gvActiveView.GetDataRow(objSelrows(i))("Path").ToString
                        strFilePath = strFilePath.Substring(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.LastIndexOf("\") + 1)
                        Call GetFileCount(strFilePath)
                    Else
                        strFilePath = gvActiveView.GetDataRow(objSelrows(i))("Path").ToString
                        If strFilePath.Substring(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                            intFolFileCount = intFolFileCount + 1
                        End If
                    End If
                End If
            Next

            ' The bar maximum adds the single files to fileCount, which was zeroed before the
            ' first pass. For example, 2 "FL" rows and a fileCount of 10 give a maximum of 12.
            objfilestat.pbcFile.Properties.Maximum = intFolFileCount + fileCount
            objfilestat.Show()
            Dim obj As New clsCheckinCheckout
            blnChrLimit = False
            For i = 0 To objSelrows.Length - 1
                objfilestat.lblMsg.Text = "File transfer in progress...  " & gvActiveView.GetDataRow(objSelrows(i))("Name").ToString
                objfilestat.lblMsg.Update()
                ' A DBNull path gives an empty string from ToString, so rows skipped in the first
                ' pass are skipped here too.
                If gvActiveView.GetDataRow(objSelrows(i))("Path").ToString <> "" Then
                    If gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.Substring(0, 2) = "DR" Then
                        gvActiveView.GetDataRow(objSelrows(i))("Path") = getFolderId(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString)
                    End If
                    strFilePath = gvActiveView.GetDataRow(objSelrows(i))("Path").ToString
                    strFilePath = strFilePath.Substring(gvActiveView.GetDataRow(objSelrows(i))("Path").ToString.LastIndexOf("\") + 1)
                    ' Once blnChrLimit is true, this row and all later selected rows are skipped.
                    If blnChrLimit Then Exit For
                    If strFilePath.StartsWith("FD") Then
                        ' When a folder with the same name already exists, the user is asked
                        ' first. Yes calls PasteFolderFile with its last argument True; No skips
                        ' that folder.
                        If Directory.Exists(strDestFolder & "\" & gvActiveView.GetDataRow(objSelrows(i))("Name").ToString) Then
                            If XtraMessageBox.Show("Destination path already contains folder """ & gvActiveView.GetDataRow(objSelrows(i))("Name").ToString & """. " & Message("A177"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                obj.PasteFolderFile(gvActiveView.GetDataRow(objSelrows(i)), strDestFolder.ToString, False, objfilestat, False, True)
                            End If
                        Else
                            obj.PasteFolderFile(gvActiveView.GetDataRow(objSelrows(i)), strDestFolder.ToString, False, objfilestat, False, False)
                        End If
                    Else
                        obj.PasteFolderFile(gvActiveView.GetDataRow(objSelrows(i)), strDestFolder.ToString, False, objfilestat, False, False)
                    End If

                End If
            Next
            objfilestat.Close()
            obj = Nothing

            Call optimizeMemory()

            ' blnFileExpError was cleared at the start of the handler and is read only after every
            ' row has been handled. A single notice is shown for the whole batch, and the flag is
            ' reset.
            If blnFileExpError Then
                blnFileExpError = False
                XtraMessageBox.Show(Me, Message("A175"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Me.Cursor = Cursors.Default
        Catch exp As Exception
            ' Restores the cursor and closes the progress window if it exists, so a failed copy
            ' does not leave the form in a busy state.
            Me.Cursor = Cursors.Default
            If objfilestat IsNot Nothing Then objfilestat.Close()
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    'PURPOSE : TO SET THE FOCUS TO A TASK ,WHEN THAT PARTICULAR TASK IS CLICKED FORM GRID VIEW

    Public Sub setFocus()
        Try
            ' Scans the rows in display order and focuses the first one whose TASKID equals
            ' strTaskId. If no row matches, the focused row stays unchanged.
            For i As Integer = 0 To gvActiveView.RowCount - 1
                If (gvActiveView.GetRowCellValue(i, "TASKID") = strTaskId) Then
                    gvActiveView.FocusedRowHandle = i
                    Exit For
                End If
            Next
        Catch Exp As Exception
            If Show_Error Then
                MessageBox.Show(Exp.ToString)
            End If
        End Try
    End Sub

End Class
