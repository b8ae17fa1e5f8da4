' Lets the user create or edit a category and its list of properties, kept as CATEGORYDETAIL rows
' in a Firebird database. The properties live in an in-memory DataSet whose table "ITEM" is bound
' to the grid, with a second copy, "ITEM1", loaded at the same time. The Add, Edit and Delete
' buttons share one handler, picked by the button's Tag, and change only the in-memory rows.
' Nothing reaches the database until OK or Reorder writes the rows. In new mode every row is
' inserted; in edit mode each row's DataRowState decides whether it is inserted, updated or
' deleted. OpenMode must come from the overloaded constructor before Load runs, because every
' later step branches on it.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Public Class frmAddCategory

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Compared against "N" and "E" in Load, CheckValidData, OK and Reorder. Only the overloaded
    ''' constructor sets it; with the parameterless constructor it stays Nothing, so none of those
    ''' branches run.
    ''' </summary>
    Private OpenMode As String
    ''' <summary>
    ''' Category id to load in edit mode; it defaults to 0 when the caller passes none.
    ''' </summary>
    Private mCatID As Short
    ''' <summary>
    ''' Shared scratch buffer for SQL text, overwritten by every method that builds a statement.
    ''' </summary>
    Private SqlStr As String
    ''' <summary>
    ''' Category name as loaded in edit mode. It lets the duplicate-name check be skipped when the
    ''' name is unchanged apart from letter case, and Reorder refreshes it after saving.
    ''' </summary>
    Private ExistName As String

    ''' <summary>
    ''' Designer constructor: it leaves OpenMode and mCatID unset, so Load fills nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''This is overload constructor.
    Public Sub New(ByVal OpenMode As String, Optional ByVal catid As Short = 0)
        MyBase.New()
        ' Both fields are stored before InitializeComponent, and only the Load handler reads them
        ' afterwards.
        Me.OpenMode = OpenMode
        Me.mCatID = catid
        InitializeComponent()
    End Sub
#End Region

    ''Declare data set to store category item detail.
    Private ds As New DataSet

    ''' <summary>
    ''' Loads the detail rows of one category, ordered by SRNO, into "ITEM" for the grid and again
    ''' into "ITEM1". With the default catid of 0, the query still supplies the column schema, so a
    ''' new category starts with a table that has the right columns.
    ''' </summary>
    Private Sub FillProperty(Optional ByVal catid As Short = 0)
        Dim sda As New FbDataAdapter("Select ITEMID,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT from CATEGORYDETAIL where catid=" & catid & " order by srno", fbcon)
        ' Clearing drops both tables, so a reload after Reorder starts fresh. Fill also accepts
        ' the rows it loads, so every row begins as Unchanged and the save only acts on later
        ' edits.
        ds.Tables.Clear()
        sda.Fill(ds, "ITEM")
        sda.Fill(ds, "ITEM1") ''It's replica table that is used to remember data at current time.for refresh: It's in case you click cancel button.
        ' The grid builds its columns from the table schema. A VisibleIndex of -1 then hides
        ' ITEMID, HIDDENFLAG, ISDEFAULT and SRNO, leaving only the name and type columns visible.
        gdCategory.DataSource = ds.Tables("ITEM")
        gvCategory.Columns("ITEMID").VisibleIndex = -1
        gvCategory.Columns("ITEMNAME").VisibleIndex = 1
        gvCategory.Columns("DATATYPE").VisibleIndex = 2
        gvCategory.Columns("HIDDENFLAG").VisibleIndex = -1
        gvCategory.Columns("ISDEFAULT").VisibleIndex = -1
        gvCategory.Columns("SRNO").VisibleIndex = -1
        gvCategory.Columns("ITEMNAME").Caption = "Property"
        gvCategory.Columns("DATATYPE").Caption = "Type"
    End Sub

    Private Sub frmAddCategory_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            ' OpenMode "E" loads an existing category and "N" starts a new one. Any other value
            ' leaves the form empty. An error here is shown and saving is turned off.
            If OpenMode = "E" Then
                ' Edit mode: the details are loaded, then the category name is read with a scalar
                ' query. The id is kept in the text box Tag because OK and Reorder read the
                ' category id from there.
                Me.Text = strDPETitle & " - Edit Category"
                FillProperty(mCatID)
                SqlStr = "select catname from category where catid=" & mCatID & ""
                Dim cmd As New FbCommand(SqlStr, fbcon)
                ' ExecuteScalar returns the first column of the first row, which is the category
                ' name for this id.
                txtCatName.Text = cmd.ExecuteScalar
                txtCatName.Tag = mCatID
                ExistName = txtCatName.Text ''It's keep value to existname field that is used to compare in existing and new category name..
                cmd.Dispose()
            ElseIf OpenMode = "N" Then
                Me.Text = strDPETitle & " - New Category"
                ' New mode loads the empty schema. Edit, Delete and Reorder start disabled because
                ' there are no rows yet; the Add branch enables Edit and Delete after the first
                ' property is added.
                FillProperty()
                txtCatName.Focus()
                btnReorder.Enabled = False
                btnEdit.Enabled = False
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failed load disables OK and Reorder, so a half-loaded category cannot be written
            ' back.
            btnOk.Enabled = False
            btnReorder.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves Add, Delete and Edit. The button's Tag string ("A", "E" or "D") picks the
    ''' branch, read late-bound through sender. Add and Edit fall through to the shared tail below,
    ''' which copies the dialog values into dr.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click, btnDelete.Click, btnEdit.Click
        Dim dr As DataRow
        Dim drDefault As DataRow
        Dim Pform As frmAddItem
        Dim i, j As Short
        ' Set when the entered name clashes with another row, and reset before the dialog is
        ' reopened, so each pass through the loop starts clean.
        Dim ExistItem As Boolean = False
        Try
            Select Case sender.tag.ToString
                Case "A"
                    ' Reopens the property dialog until the name is unique or the user cancels,
                    ' and a cancel leaves the table untouched. The comparison ignores case, so
                    ' "Color" and "COLOR" clash. It uses the grid's RowCount, so deleted rows,
                    ' which the view no longer shows, are not compared.
                    Do
                        ' A fresh dialog on each pass, so the rejected values are not kept for the
                        ' retry.
                        Pform = New frmAddItem("N", 0, 0)
                        Pform.btnSave.Text = "&Save"
                        ''Generate new form if user inputs duplicate column name.
                        If Pform.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
                        ''If user inputs duplicate column name then shows with error message and open property.
                        For i = 0 To gvCategory.RowCount - 1
                            If gvCategory.GetRowCellValue(i, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = Pform.PropValue("Name").ToString.ToUpper Then
                                XtraMessageBox.Show(Message("A99"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ExistItem = True
                                Exit For
                            End If
                        Next
                        If ExistItem = False Then Exit Do Else ExistItem = False
                    Loop

                    ''It creates new row.
                    dr = ds.Tables("ITEM").NewRow
                    dr("ITEMID") = 0
                    dr("SRNO") = 0

                Case "E"
                    ''If user selects NOTE and NOTES column then can not able edit.
                    If gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = "NOTE" Or gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = "NOTES" Then
                        XtraMessageBox.Show(Message("A112"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    ''Generate new form with previous property value.
                    Do
                        ' Rebuilt on every retry from the focused grid row, so the dialog always
                        ' reopens with the stored values and not with the rejected edit. PropValue
                        ' is cleared first so the Add calls cannot meet keys that are already
                        ' present.
                        Pform = New frmAddItem("E", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMID")), 0)
                        Pform.PropValue.Clear()
                        ''Assign data at first time.
                        Pform.PropValue.Add("Name", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMNAME")))
                        Pform.PropValue.Add("Type", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("DATATYPE")))
                        Pform.PropValue.Add("Hidden", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("HIDDENFLAG")))
                        Pform.PropValue.Add("Srno", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("SRNO")))
                        Pform.PropValue.Add("Default", gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ISDEFAULT")))
                        Pform.btnSave.Text = "&Update"
                        ''User clicks cancel button then again comes to main form.
                        If Pform.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
                        ' The focused row is skipped, so keeping an item's own name is not
                        ' reported as a duplicate.
                        For i = 0 To gvCategory.RowCount - 1
                            ''Focused Item is selected then does not report error message.
                            If gvCategory.FocusedRowHandle <> i Then
                                If gvCategory.GetRowCellValue(i, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = Pform.PropValue("Name").ToString.ToUpper Then
                                    XtraMessageBox.Show(Message("A99"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ExistItem = True
                                    Exit For
                                End If
                            End If
                        Next
                        If ExistItem = False Then Exit Do Else ExistItem = False
                    Loop

                    ''Assign row of data table
                    dr = gvCategory.GetDataRow(gvCategory.FocusedRowHandle)

                Case "D"
                    ''If user selects NOTE and NOTES column then can not able delete.
                    If gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = "NOTE" Or gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns("ITEMNAME")).ToString.ToUpper = "NOTES" Then
                        XtraMessageBox.Show(Message("A112"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    If XtraMessageBox.Show(Message("A116"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Deleting a row loaded from the database only marks it Deleted, and it
                        ' stays in Rows so the save can issue the DELETE. A row added in this
                        ' session is removed outright.
                        j = gvCategory.FocusedRowHandle

                        ''Delete Row.
                        ''--delete in such way so maintain column position.
                        gvCategory.GetDataRow(gvCategory.FocusedRowHandle).Delete()

                        ''Change SrNo.
                        For i = 0 To ds.Tables("ITEM").DefaultView.Count - 1
                            dr = ds.Tables("ITEM").DefaultView(i).Row
                            dr("SRNO") = i + 1
                        Next
                        gdCategory.Refresh()

                        gdCategory.DataSource = ds.Tables("ITEM")

                        ''If no row then user can not able edit and delete.
                        If gvCategory.RowCount = 0 Then
                            btnEdit.Enabled = False
                            btnDelete.Enabled = False
                        Else
                            btnEdit.Enabled = True
                            btnDelete.Enabled = True
                        End If

                    End If
                    ' Leaves here because the shared tail below needs Pform, which the delete
                    ' branch never creates.
                    Exit Sub
            End Select

            ' Shared tail for Add and Edit: copies the values confirmed in the dialog into dr.
            dr("ITEMNAME") = Pform.PropValue("Name")
            dr("DATATYPE") = Pform.PropValue("Type")
            dr("HIDDENFLAG") = Pform.PropValue("Hidden")
            ''If there is previous default value then set it to N.
            If Pform.PropValue("Default") = "Y" Then
                For j = 0 To ds.Tables("ITEM").DefaultView.Count - 1
                    drDefault = ds.Tables("ITEM").DefaultView(j).Row
                    drDefault("ISDEFAULT") = "N" ''Previous is false and now current selection is true.
                Next
            End If
            dr("ISDEFAULT") = Pform.PropValue("Default")

            ''It adds data in grid and it's also avoid add row if user selects cancel button.
            If sender.tag = "A" Then
                ds.Tables("ITEM").Rows.Add(dr)
                btnEdit.Enabled = True
                btnDelete.Enabled = True
            End If
            gdCategory.Refresh()
            gdCategory.DataSource = ds.Tables("ITEM")
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the input is invalid, the reverse of what the name suggests, and callers
    ''' abort on True. The checks run in order: a blank name, forbidden characters, a duplicate
    ''' category name, then at least one property. Each failure shows a message, focuses the control
    ''' at fault and stops further checks.
    ''' </summary>
    Private Function CheckValidData() As Boolean
        CheckValidData = False
        If txtCatName.Text.Trim = "" Then
            XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            CheckValidData = True
            txtCatName.Focus()
        ElseIf Checkstring(txtCatName.Text, "\:|<>?*""") Then
            XtraMessageBox.Show(Me, "/:*?<>|"" " & Message("A210"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            CheckValidData = True
            txtCatName.Focus()
        Else
            ' In new mode any existing category with this name is a duplicate. In edit mode the
            ' database lookup is skipped when the name differs from ExistName only in case, so
            ' renaming "Books" to "BOOKS" is allowed.
            If OpenMode = "N" Then
                If IsDuplicate(txtCatName.Text.Trim, "catname", "category", 0) Then
                    XtraMessageBox.Show("Category " & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CheckValidData = True
                    txtCatName.Focus()
                    Exit Function
                End If
            ElseIf OpenMode = "E" Then
                If ExistName.ToUpper <> txtCatName.Text.Trim.ToUpper AndAlso IsDuplicate(txtCatName.Text.Trim, "catname", "category", 0) Then
                    XtraMessageBox.Show("Category " & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CheckValidData = True
                    txtCatName.Focus()
                    Exit Function
                End If
            End If
            ' RowCount counts only visible rows, so a category whose properties have all been
            ' deleted is rejected.
            If gvCategory.RowCount = 0 Then
                XtraMessageBox.Show(Message("A98"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnAdd.Focus()
                CheckValidData = True
            End If
        End If
    End Function

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim cmd As FbCommand
        ' Both i and catid are declared as Integer; New Integer simply gives zero.
        Dim i, catid As New Integer
        Dim IsNoteColumn, NoteFlag As Boolean
        catid = 0
        NoteFlag = False
        IsNoteColumn = False
        Try
            ''It is check valid data.
            If CheckValidData() Then Exit Sub
            ' Statements run one by one as they are reached, and no transaction is opened here.
            ' Anything executed before an exception stays in the database, and the dialog stays
            ' open.
            If OpenMode = "N" Then
                ' New category: the id comes from Max_ID and is concatenated into the SQL, while
                ' the name is passed as a parameter.
                catid = Max_ID("catid", "category", Nothing)
                SqlStr = "Insert into category(catid,catname) values(" & catid & ",@CATNAME)"
                cmd = New FbCommand(SqlStr, fbcon)
                cmd.Parameters.Add("@CATNAME", txtCatName.Text.Trim())
                cmd.ExecuteNonQuery()

                ''It insert categorydetail information.
                For i = 0 To ds.Tables("ITEM").Rows.Count - 1
                    SqlStr = "Insert Into categorydetail(ITEMID,catid,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT) values (" & Max_ID("itemid", "categorydetail", Nothing) & ", " & catid & ",@ITEMNAME,@DATATYPE,@HIDDENFLAG," & Max_Srno(catid) & ",@ISDEFAULT)"
                    cmd = New FbCommand(SqlStr, fbcon)
                    cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                    cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                    cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                    cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                    cmd.ExecuteNonQuery()

                    ''If Notes and Note column is available then set this falg so can not inserted again.
                    If ds.Tables("ITEM").Rows(i).Item("ITEMNAME").ToString.ToUpper = "NOTE" Or ds.Tables("ITEM").Rows(i).Item("ITEMNAME").ToString.ToUpper = "NOTES" Then NoteFlag = True
                Next

                ''It insert Notes column and set flag to true.
                If NoteFlag = False Then

                    ''Insert Notes column automatically default column.
                    SqlStr = "Insert Into categorydetail(ITEMID,catid,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT) values (" & Max_ID("itemid", "categorydetail", Nothing) & ", " & catid & ",'" & "Notes" & "','Memo','N'," & Max_Srno(catid) & ",'N')"
                    cmd = New FbCommand(SqlStr, fbcon)
                    cmd.ExecuteNonQuery()
                End If
            ElseIf OpenMode = "E" Then
                ' The category id comes from the Tag set in Load and is converted to Integer.
                catid = txtCatName.Tag
                SqlStr = "Update category set catname=@CATNAME where catid=" & txtCatName.Tag & ""
                cmd = New FbCommand(SqlStr, fbcon)
                cmd.Parameters.Add("@CATNAME", txtCatName.Text.Trim())
                cmd.ExecuteNonQuery()

                ''It update and insert data.
                Dim dr As DataRow
                ' Walks Rows by index, which still holds rows marked Deleted. A deleted row's
                ' current values cannot be read, so its ITEMID is taken from "ITEM1" at the same
                ' index. This relies on the two tables keeping their rows in the same positions.
                For i = 0 To ds.Tables("ITEM").Rows.Count - 1
                    dr = ds.Tables("ITEM").Rows(i)
                    ''If row is deleted then delete from database.
                    If dr.RowState = DataRowState.Deleted Then
                        SqlStr = "Delete from CATEGORYDETAIL Where ITEMID=" & ds.Tables("ITEM1").Rows(i).Item("ITEMID")
                        cmd = New FbCommand(SqlStr, fbcon)
                        cmd.ExecuteNonQuery()
                    ElseIf dr.RowState = DataRowState.Modified Then
                        ''Row is modified then update to modified column in database.
                        SqlStr = "Update categorydetail set itemname=@ITEMNAME,datatype=@DATATYPE,hiddenflag=@HIDDENFLAG,ISDEFAULT=@ISDEFAULT,srno=" & ds.Tables("ITEM").Rows(i).Item("SRNO") & " where itemid=" & ds.Tables("ITEM").Rows(i).Item("ITEMID") & ""
                        cmd = New FbCommand(SqlStr, fbcon)
                        cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                        cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                        cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                        cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                        cmd.ExecuteNonQuery()
                    ElseIf dr.RowState = DataRowState.Added Then
                        ''Row is added then insert otherwise column is empty.
                        Dim newItemId As Integer = Max_ID("itemid", "categorydetail", Nothing)
                        SqlStr = "Insert Into categorydetail(ITEMID,catid,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT) values (" & newItemId & ", " & catid & ",@ITEMNAME,@DATATYPE,@HIDDENFLAG," & Max_Srno(catid) & ",@ISDEFAULT)"
                        cmd = New FbCommand(SqlStr, fbcon)
                        cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                        cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                        cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                        cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                        cmd.ExecuteNonQuery()

                        ''It insert category item value.
                        Dim itemval As String = ""
                        Dim ds1 As New DataSet
                        ' Each distinct catitemid already stored for this category gets a value
                        ' row for the new property, built from an empty string through PassFile,
                        ' so existing entries also carry the new property.
                        SqlStr = "select catitemid from categoryitemvalue where catid=" & catid & " group by catitemid"
                        Dim da1 As New FbDataAdapter(SqlStr, fbcon)
                        da1.Fill(ds1, "ADD")
                        ''It insert record from group category item.
                        For j As Short = 0 To ds1.Tables("ADD").Rows.Count - 1
                            SqlStr = "insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values (@CATITEMID," & catid & "," & newItemId & ",@ITEMVALUE)"
                            cmd = New FbCommand(SqlStr, fbcon)
                            cmd.Parameters.Add("@CATITEMID", ds1.Tables("ADD").Rows(j).Item("catitemid").ToString())
                            cmd.Parameters.Add("@ITEMVALUE", PassFile(itemval, True, ""))
                            cmd.ExecuteNonQuery()
                        Next j
                        da1.Dispose()
                        ds1.Dispose()
                    End If
                Next i
            End If
            cmd.Dispose()
            ' Reached only when every statement succeeded. On an exception the error is shown and
            ' the dialog stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

    ''It is when user click Up/Down button then change property order.
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim SelRowNo, CurRowNo As Short
            Dim ITEMID As Integer
            Dim itemcaption As String
            Dim datatype As String
            Dim hiddenflag As String
            Dim dr As DataRow
            Dim dr1 As DataRow
            SelRowNo = gvCategory.FocusedRowHandle
            If gvCategory.SelectedRowsCount > 0 Then
                ' Moves the focused property up or down, picked by the button Tag. It copies the
                ' neighbouring row (Up) or the focused row (Down), removes that row and inserts
                ' the copy one place further on, in both "ITEM" and "ITEM1". Grid row handles are
                ' used as table indexes, which holds only while the view shows rows in table
                ' order.
                Select Case sender.tag.ToString
                    Case "U" ''Up Button
                        ' The top row cannot move up. For example, with rows a,b,c,d and c focused
                        ' (2), b is copied, index 1 removed and the copy inserted at 2, giving
                        ' a,c,b,d with focus on index 1, still c.
                        If SelRowNo = 0 Then Exit Sub
                        CurRowNo = SelRowNo ''It keeps current row.
                        ''It checks selected rows old value assign for refreshing.
                        ITEMID = gvCategory.GetRowCellValue(SelRowNo - 1, gvCategory.Columns("ITEMID"))
                        itemcaption = gvCategory.GetRowCellValue(SelRowNo - 1, gvCategory.Columns("ITEMNAME"))
                        datatype = gvCategory.GetRowCellValue(SelRowNo - 1, gvCategory.Columns("DATATYPE"))
                        hiddenflag = gvCategory.GetRowCellValue(SelRowNo - 1, gvCategory.Columns("HIDDENFLAG"))
                        dr = ds.Tables("ITEM").NewRow
                        dr1 = ds.Tables("ITEM1").NewRow
                        ''It stores values in both data table Item and Item1 at new row.
                        dr(0) = ITEMID
                        dr(1) = itemcaption
                        dr(2) = datatype
                        dr(3) = hiddenflag
                        dr1(0) = ITEMID
                        dr1(1) = itemcaption
                        dr1(2) = datatype
                        dr1(3) = hiddenflag

                        ''After get new value in column then rempve row that user selects.
                        ds.Tables("ITEM").Rows.RemoveAt(SelRowNo - 1)
                        ' AcceptChanges commits every pending row state in "ITEM". After a move,
                        ' rows added, edited or deleted earlier in this session no longer show as
                        ' such to the state-based save.
                        ds.Tables("ITEM").AcceptChanges()
                        ''Item row insert in at current row.
                        ds.Tables("ITEM").Rows.InsertAt(dr, SelRowNo)
                        ds.Tables("ITEM").AcceptChanges()

                        ds.Tables("ITEM1").Rows.RemoveAt(CurRowNo - 1)
                        ds.Tables("ITEM1").Rows.InsertAt(dr1, CurRowNo)
                        gvCategory.FocusedRowHandle = SelRowNo - 1
                    Case "D" ''Down Button
                        ''It chack selected last row
                        If SelRowNo = (gvCategory.RowCount - 1) Then Exit Sub
                        ''It checks selected rows old value.
                        ITEMID = gvCategory.GetRowCellValue(SelRowNo, gvCategory.Columns("ITEMID"))
                        itemcaption = gvCategory.GetRowCellValue(SelRowNo, gvCategory.Columns("ITEMNAME"))
                        datatype = gvCategory.GetRowCellValue(SelRowNo, gvCategory.Columns("DATATYPE"))
                        hiddenflag = gvCategory.GetRowCellValue(SelRowNo, gvCategory.Columns("HIDDENFLAG"))
                        dr = ds.Tables("ITEM").NewRow
                        dr1 = ds.Tables("ITEM1").NewRow
                        ''It stores values in both data table Item and Item1 at new row.
                        dr(0) = ITEMID
                        dr(1) = itemcaption
                        dr(2) = datatype
                        dr(3) = hiddenflag
                        dr1(0) = ITEMID
                        dr1(1) = itemcaption
                        dr1(2) = datatype
                        dr1(3) = hiddenflag

                        ''After get new value in column then rempve row that user selects.
                        ds.Tables("ITEM").Rows.RemoveAt(SelRowNo)
                        ds.Tables("ITEM").AcceptChanges()
                        ds.Tables("ITEM").Rows.InsertAt(dr, SelRowNo + 1)
                        ds.Tables("ITEM").AcceptChanges()


                        ds.Tables("ITEM1").Rows.RemoveAt(SelRowNo)
                        ds.Tables("ITEM1").AcceptChanges()
                        ds.Tables("ITEM1").Rows.InsertAt(dr1, SelRowNo + 1)
                        ds.Tables("ITEM1").AcceptChanges()
                        gvCategory.RefreshData()
                        gvCategory.FocusedRowHandle = SelRowNo + 1
                End Select
            End If
        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are ignored and the
            ' tables stay as far as the move got.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation and validation, saves the category the same way OK does, then opens
    ''' frmReorder for the saved id and reloads the grid from the database. In new mode neither the
    ''' Notes row nor categoryitemvalue rows are written here.
    ''' </summary>
    Private Sub btnReorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReorder.Click
        Dim cmd As FbCommand
        If XtraMessageBox.Show(Message("A117"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            If CheckValidData() Then Exit Sub
            ''It checks no duplicate item.
            If ExistName.ToUpper <> txtCatName.Text.Trim.ToUpper AndAlso IsDuplicate(txtCatName.Text.Trim, "catname", "category", 0) Then
                XtraMessageBox.Show("Category " & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtCatName.Focus()
                Exit Sub
            End If
            Dim i As Short
            Dim catid As New Integer
            catid = 0
            Try
                If OpenMode = "N" Then
                    catid = Max_ID("catid", "category", Nothing)
                    SqlStr = "Insert into category(catid,catname) values(" & catid & ",@CATNAME)"
                    cmd = New FbCommand(SqlStr, fbcon)
                    cmd.Parameters.Add("@CATNAME", txtCatName.Text.Trim())
                    cmd.ExecuteNonQuery()

                    ''It insert categorydetail information.
                    For i = 0 To ds.Tables("ITEM").Rows.Count - 1
                        ' As in OK: each row gets a fresh ITEMID and SRNO from Max_ID and
                        ' Max_Srno, in Rows order.
                        SqlStr = "Insert Into categorydetail(ITEMID,catid,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT) values (" & Max_ID("itemid", "categorydetail", Nothing) & ", " & catid & ",@ITEMNAME,@DATATYPE,@HIDDENFLAG," & Max_Srno(catid) & ",@ISDEFAULT)"
                        cmd = New FbCommand(SqlStr, fbcon)
                        cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                        cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                        cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                        cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                        cmd.ExecuteNonQuery()
                    Next
                ElseIf OpenMode = "E" Then
                    catid = txtCatName.Tag
                    SqlStr = "Update category set catname=@CATNAME where catid=" & txtCatName.Tag & ""
                    cmd = New FbCommand(SqlStr, fbcon)
                    cmd.Parameters.Add("@CATNAME", txtCatName.Text.Trim())
                    cmd.ExecuteNonQuery()

                    ''It update and insert data.
                    Dim dr As DataRow
                    For i = 0 To ds.Tables("ITEM").Rows.Count - 1
                        dr = ds.Tables("ITEM").Rows(i)
                        ''If row is deleted then delete from database.
                        If dr.RowState = DataRowState.Deleted Then
                            ' Like OK, this reads the deleted row's ITEMID from "ITEM1" at the
                            ' same index.
                            SqlStr = "Delete from CATEGORYDETAIL Where ITEMID=" & ds.Tables("ITEM1").Rows(i).Item("ITEMID")
                            cmd = New FbCommand(SqlStr, fbcon)
                            cmd.ExecuteNonQuery()
                        ElseIf dr.RowState = DataRowState.Modified Then
                            ''Row is modified then update to modified column in database.
                            SqlStr = "Update categorydetail set itemname=@ITEMNAME,datatype=@DATATYPE,hiddenflag=@HIDDENFLAG,ISDEFAULT=@ISDEFAULT,srno=" & ds.Tables("ITEM").Rows(i).Item("SRNO") & " where itemid=" & ds.Tables("ITEM").Rows(i).Item("ITEMID") & ""
                            cmd = New FbCommand(SqlStr, fbcon)
                            cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                            cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                            cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                            cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                            cmd.ExecuteNonQuery()
                        ElseIf dr.RowState = DataRowState.Added Then
                            ''Row is added then insert otherwise column is empty.
                            Dim newItemId As Integer = Max_ID("itemid", "categorydetail", Nothing)
                            SqlStr = "Insert Into categorydetail(ITEMID,catid,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO,ISDEFAULT) values (" & newItemId & ", " & catid & ",@ITEMNAME,@DATATYPE,@HIDDENFLAG," & Max_Srno(catid) & ",@ISDEFAULT)"
                            cmd = New FbCommand(SqlStr, fbcon)
                            cmd.Parameters.Add("@ITEMNAME", CStr(ds.Tables("ITEM").Rows(i).Item("ITEMNAME")))
                            cmd.Parameters.Add("@DATATYPE", ds.Tables("ITEM").Rows(i).Item("DATATYPE").ToString())
                            cmd.Parameters.Add("@HIDDENFLAG", ds.Tables("ITEM").Rows(i).Item("HIDDENFLAG").ToString())
                            cmd.Parameters.Add("@ISDEFAULT", ds.Tables("ITEM").Rows(i).Item("ISDEFAULT").ToString())
                            cmd.ExecuteNonQuery()

                            ''It insert category item value.
                            Dim itemval As String = ""
                            Dim ds1 As New DataSet
                            ' Each existing catitemid of this category gets an empty value row for
                            ' the new property, as in OK.
                            SqlStr = "select catitemid from categoryitemvalue where catid=" & catid & " group by catitemid"
                            Dim da1 As New FbDataAdapter(SqlStr, fbcon)
                            da1.Fill(ds1, "ADD")
                            ''It insert record from group category item.
                            For j As Short = 0 To ds1.Tables("ADD").Rows.Count - 1
                                SqlStr = "insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values (@CATITEMID," & catid & "," & newItemId & ",@ITEMVALUE)"
                                cmd = New FbCommand(SqlStr, fbcon)
                                cmd.Parameters.Add("@CATITEMID", ds1.Tables("ADD").Rows(j).Item("catitemid").ToString())
                                cmd.Parameters.Add("@ITEMVALUE", PassFile(itemval, True, ""))
                                cmd.ExecuteNonQuery()
                            Next j
                            da1.Dispose()
                            ds1.Dispose()
                        End If
                    Next i

                    ' Keeps the saved name so later duplicate checks compare against what is now
                    ' stored.
                    ExistName = txtCatName.Text
                End If
                ' frmReorder receives the mode and the saved id. FillProperty then reloads both
                ' tables, so the grid shows the stored order and every row state is reset to
                ' Unchanged.
                Dim objFrmReOrder As New frmReorder(OpenMode, catid)
                objFrmReOrder.ShowDialog()
                FillProperty(catid)
            Catch ex As Exception
                ' Errors are shown only when Show_Error is set. Finally disposes the last command
                ' created.
                If Show_Error Then MessageBox.Show(ex.ToString)
            Finally
                cmd.Dispose()
            End Try
        End If
    End Sub
End Class
