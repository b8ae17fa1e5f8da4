' Lets the user create a profile or edit an existing one. A profile has a name, a description and
' an ordered list of properties, each with a default value, all stored in a Firebird database. The
' left grid (dgridViewProp) is bound to every row of PROPERTIES. The right grid (dgridViewProf) is
' bound to the in-memory propTable. The add and remove buttons move rows between the two grids,
' the up and down buttons reorder propTable, and CustomRowCellEdit picks a Default Value editor
' from each row's data type. On save, the PROFILE row is written through the ADDPROFILE or
' UPDATEPROFILE stored procedure, and then one PROFILEPROPERTIES row is inserted for each assigned
' grid row, in grid order.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Partial Public Class frmAddProfile
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Holds the ID that autogenerates returns when saving in add mode; the same value goes to
    ''' ADDPROFILE and to every PROFILEPROPERTIES insert for the new profile.
    ''' </summary>
    Dim intNewProfID As Integer
    ''' <summary>
    ''' A value of 2 selects edit mode, which loads the profile intProfID and updates it on save;
    ''' any other value, including the 0 left by the parameterless constructor, adds a new profile.
    ''' </summary>
    Dim intSaveMode As Short
    ''' <summary>
    ''' The profile being edited; it is used only when intSaveMode is 2, is concatenated into the
    ''' SQL in readprofiles and the delete, and defaults to 0 from the constructor.
    ''' </summary>
    Dim intProfID As Short
    ''' <summary>
    ''' The adapter and DataSet hold the PROPERTIES rows that the available grid is bound to; Load,
    ''' readprofiles, add all and remove all each refill the same "PROPERTIES" table.
    ''' </summary>
    Dim fbdapprop As FbDataAdapter
    Dim fbdstprop As New DataSet
    ''' <summary>
    ''' Backs the assigned grid. createtable gives it five columns in the fixed order PropertyID,
    ''' Property Name, Description, Data Type, Default Value, and rows are filled by index 0 to 4,
    ''' so that order must not change.
    ''' </summary>
    Dim propTable As New DataTable("PROPERTIES")
    Dim propCol As DataColumn
    ''' <summary>
    ''' A scratch row shared by every method that builds a propTable row; each use creates a fresh
    ''' row before filling it.
    ''' </summary>
    Dim myDataRow As DataRow
    Dim chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    ''' <summary>
    ''' Per-cell editors that CustomRowCellEdit creates anew for each request and assigns to the
    ''' Default Value cell.
    ''' </summary>
    Friend WithEvents dtpTemp As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Dim cmbTemp, cmbtemp2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    ''' <summary>
    ''' These are set when a date editor is given to a row. CellValueChanged then cuts that row's
    ''' Default Value at its first space once and clears blnhandle.
    ''' </summary>
    Dim inthandle As Short
    Dim blnhandle As Boolean

    ''' <summary>
    ''' With this constructor intSaveMode stays 0, so the form opens in add mode.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The fields are set before InitializeComponent, so they are ready when Load runs.
    ''' </summary>
    Public Sub New(ByVal intSaveMode As Short, Optional ByVal intProfID As Short = 0)
        Me.intSaveMode = intSaveMode
        Me.intProfID = intProfID
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' In edit mode, createtable must run before readprofiles, because readprofiles adds rows to
    ''' propTable and fills the available grid itself. In add mode the available grid is filled here
    ''' and propTable stays empty. The grid columns below are looked up by name, so they must match
    ''' the query aliases and the names that createtable uses.
    ''' </summary>
    Private Sub frmAddProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'set system icon on cancel,message boxes
            MainModule.LoadApplicationIcon(Me)
            If intSaveMode = 2 Then
                createtable()
                readprofiles()
            Else
                fbdapprop = New FirebirdSql.Data.Firebird.FbDataAdapter("Select propertyid,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", MainModule.fbcon)
                fbdstprop.Clear()
                fbdapprop.Fill(fbdstprop, "PROPERTIES") 'Fill DataSet
                dgridAvailProp.DataSource = fbdstprop.Tables("PROPERTIES") 'Fill DataGrid DataView One
                createtable()
            End If
            ' VisibleIndex -1 hides the ID column, while GetRowCellValue can still read it by
            ' name.
            dgridViewProp.Columns("PROPERTYID").VisibleIndex = -1
            dgridViewProp.Columns("PROPERTYNAME").Caption = "Property"
            dgridViewProp.Columns("PROPERTYDESC").Caption = "Description"
            dgridViewProp.Columns("DATATYPE").Caption = "Type"
            dgridViewProp.Columns("PROPERTYNAME").Width = 100
            dgridViewProp.Columns("PROPERTYDESC").Width = 170
            dgridViewProp.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            dgridViewProp.MoveFirst()
            ' Only Default Value stays editable in the assigned grid, because the name and type
            ' come from PROPERTIES.
            dgridViewProf.Columns("Property Name").OptionsColumn.AllowEdit = False
            dgridViewProf.Columns("Data Type").OptionsColumn.AllowEdit = False
            dgridViewProf.Columns("PropertyID").VisibleIndex = -1
            dgridViewProf.Columns("Description").VisibleIndex = -1
            dgridViewProf.Columns("Default Value").Visible = True
            dgridViewProf.Columns("Property Name").Caption = "Property"
            dgridViewProf.Columns("Data Type").Caption = "Type"
            dgridViewProf.Columns("Property Name").Width = 150
            dgridViewProf.Columns("Data Type").Width = 50
            fbdapprop.Dispose()

            'Clear DataSet
            fbdstprop.Dispose()
            txtProfile.Focus()

        Catch eLoad As Exception
            ' Errors are swallowed silently unless Show_Error is set, and then the full exception
            ' text is shown.
            If Show_Error = True Then MessageBox.Show(eLoad.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Copies each selected available row into propTable, with a single-space default value, and
    ''' then deletes those rows from the available view. Sorting the handles and deleting from the
    ''' highest down keeps the lower handles valid. For example, a selection 4,1,2 sorts to 1,2,4,
    ''' and the rows are deleted as 4, then 2, then 1.
    ''' </summary>
    Private Sub addproperty()
        Try
            Dim i As Integer
            If dgridViewProp.SelectedRowsCount > 0 Then
                Dim aintSelectedRowHandles() As Integer = dgridViewProp.GetSelectedRows()
                For i = 0 To dgridViewProp.SelectedRowsCount - 1
                    myDataRow = propTable.NewRow
                    myDataRow(0) = dgridViewProp.GetRowCellValue(aintSelectedRowHandles(i), "PROPERTYID")
                    myDataRow(1) = dgridViewProp.GetRowCellValue(aintSelectedRowHandles(i), "PROPERTYNAME")
                    myDataRow(2) = dgridViewProp.GetRowCellValue(aintSelectedRowHandles(i), "PROPERTYDESC")
                    myDataRow(3) = dgridViewProp.GetRowCellValue(aintSelectedRowHandles(i), "DATATYPE")
                    ' The new default is a single space rather than null, so Save writes a space
                    ' unless the user edits the value.
                    myDataRow(4) = " "
                    propTable.Rows.Add(myDataRow)
                Next i
                ' AcceptChanges commits the added rows, so the later RemoveAt and InsertAt in the
                ' up and down handlers work on unchanged rows.
                propTable.AcceptChanges()
                Array.Sort(aintSelectedRowHandles)
                For i = aintSelectedRowHandles.Length - 1 To 0 Step -1
                    dgridViewProp.DeleteRow(aintSelectedRowHandles(i))
                Next
                dgridViewProp.RefreshData()
                dgridViewProf.RefreshData()
            End If

        Catch eAdd As Exception
            If Show_Error = True Then MessageBox.Show(eAdd.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' For each selected assigned row, this appends a new row to the available view with AddNewRow
    ''' and fills its four fields through FocusedRowHandle, which points at the row just added. The
    ''' Default Value is not carried back. The selected rows are then deleted from the assigned
    ''' grid, highest handle first, so the remaining handles do not shift.
    ''' </summary>
    Private Sub removeproperty()
        Dim i As Integer
        Try
            If dgridViewProf.SelectedRowsCount > 0 Then
                Dim aintSelectedRowHandles() As Integer = dgridViewProf.GetSelectedRows()
                For i = 0 To dgridViewProf.SelectedRowsCount - 1
                    dgridViewProp.AddNewRow()
                    dgridViewProp.SetRowCellValue(dgridViewProp.FocusedRowHandle, "PROPERTYID", dgridViewProf.GetRowCellValue(aintSelectedRowHandles(i), dgridViewProf.Columns("PropertyID")))
                    dgridViewProp.SetRowCellValue(dgridViewProp.FocusedRowHandle, "PROPERTYNAME", dgridViewProf.GetRowCellValue(aintSelectedRowHandles(i), dgridViewProf.Columns("Property Name")))
                    dgridViewProp.SetRowCellValue(dgridViewProp.FocusedRowHandle, "PROPERTYDESC", dgridViewProf.GetRowCellValue(aintSelectedRowHandles(i), dgridViewProf.Columns("Description")))
                    dgridViewProp.SetRowCellValue(dgridViewProp.FocusedRowHandle, "DATATYPE", dgridViewProf.GetRowCellValue(aintSelectedRowHandles(i), dgridViewProf.Columns("Data Type")))
                Next

                Array.Sort(aintSelectedRowHandles)
                For i = aintSelectedRowHandles.Length - 1 To 0 Step -1
                    dgridViewProf.DeleteRow(aintSelectedRowHandles(i))
                Next
                propTable.AcceptChanges()
                dgridViewProf.RefreshData()
            End If
        Catch eRemove As Exception
            If Show_Error = True Then MessageBox.Show(eRemove.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the five propTable columns and binds the table to the assigned grid. It must run only
    ''' once per form, because DataTable refuses a second column with the same name.
    ''' </summary>
    Private Sub createtable()
        'ON EDIT MODE THIS PROCEDURE WILL BE USED TO DISPLAY ASSOCIATED Properties

        Try
            propCol = New DataColumn
            ' These column types decide what the cells hold: an Int32 ID that Save reads back as
            ' an Integer, and strings for the other four.
            propCol.DataType = System.Type.GetType("System.Int32")
            propCol.ColumnName = "PropertyID"
            propTable.Columns.Add(propCol)

            propCol = New DataColumn
            propCol.DataType = System.Type.GetType("System.String")
            propCol.Caption = "Property"
            propCol.ColumnName = "Property Name"
            propTable.Columns.Add(propCol)

            propCol = New DataColumn
            propCol.DataType = System.Type.GetType("System.String")
            propCol.ColumnName = "Description"
            propTable.Columns.Add(propCol)

            propCol = New DataColumn
            propCol.DataType = System.Type.GetType("System.String")
            propCol.Caption = "Type"
            propCol.ColumnName = "Data Type"
            propTable.Columns.Add(propCol)

            propCol = New DataColumn
            propCol.DataType = System.Type.GetType("System.String")
            propCol.ColumnName = "Default Value"
            propTable.Columns.Add(propCol)
            dgridAssinProp.DataSource = propTable
        Catch ecreatetable As Exception
            If Show_Error = True Then MessageBox.Show(ecreatetable.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns max(PROFILEID) + 1, or 1 when the table is empty (DBNull) or the maximum is 0. For
    ''' example, a maximum of 17 gives 18. The value is computed in the client, not by the database.
    ''' </summary>
    Private Function autogenerates() As Integer
        'THIS FUNCTION GIVES NEW AUTOINCREMENTED PROFILE ID

        Dim cmdautogen As New FbCommand("select max(PROFILEID) from  PROFILE", MainModule.fbcon)
        Dim intcount As Integer
        Try

            intcount = IIf(IsDBNull(cmdautogen.ExecuteScalar), 0, cmdautogen.ExecuteScalar)
            If intcount <> 0 Then
                intcount = intcount + 1
                cmdautogen.Dispose()
                Return intcount
            Else
                intcount = 1
                cmdautogen.Dispose()
                Return intcount
            End If
        Catch eautogenerates As Exception
            If Show_Error = True Then MessageBox.Show(eautogenerates.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Returns True, after showing message A14, when another profile already has the trimmed name,
    ''' ignoring case, and also when the check itself fails. Returns False when none matches. Single
    ''' quotes are doubled to keep the SQL literal intact.
    ''' </summary>
    Private Function namevalidation(Optional ByVal strID As String = "") As Boolean
        'check if the entered name is already exists
        Dim cmdcheck As FbCommand

        Try
            If strID = "" Then
                cmdcheck = New FbCommand("select PROFILENAME from PROFILE where Upper(profilename) = '" & Replace(UCase(Trim(txtProfile.Text)), "'", "''") & "'", MainModule.fbcon)
            Else
                ' The edit-mode query leaves out the profile's own ID, so saving a profile under
                ' its unchanged name is not treated as a duplicate.
                cmdcheck = New FbCommand("select PROFILENAME from PROFILE where Upper(profilename) = '" & Replace(UCase(Trim(txtProfile.Text)), "'", "''") & "' and profileid <> '" & strID & "'", MainModule.fbcon)
            End If

            ' ExecuteScalar returns the first matching name, or Nothing when no row matches;
            ' either DBNull or Nothing counts as free.
            If Not (cmdcheck.ExecuteScalar Is DBNull.Value Or cmdcheck.ExecuteScalar Is Nothing) Then
                XtraMessageBox.Show(Me, Message("A14"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtProfile.Focus()
                cmdcheck.Dispose()
                Return True

            End If
            cmdcheck.Dispose()

        Catch enamevalidation As Exception
            If Show_Error = True Then MessageBox.Show(enamevalidation.ToString)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Joins profile, properties and profileproperties for intProfID. Each result row sets the name
    ''' and description text boxes (the same values every time) and adds one propTable row, in the
    ''' order the query returns them. The available grid is then filled with every property, and any
    ''' property already assigned is deleted from that view.
    ''' </summary>
    Private Sub readprofiles()
        'ON EDIT MODE THIS PROCEDURE WILL GET ALL ASSOCIATED PROFILES
        Dim i, t As Integer
        Dim aProflst() As Integer
        Dim cmdread As FbCommand
        Dim objresultset As FbDataReader
        Try

            ' When the profile has no linked properties the join returns no rows, so the name and
            ' description boxes stay empty.
            cmdread = New FbCommand("select profile.profileid,profile.profilename,profile.profiledesc,profileproperties.profileid,profileproperties.propertyid,profileproperties.defaultvalue" _
                                    & ",properties.propertyid,properties.propertyname,properties.propertydesc,properties.datatype from profile,properties,profileproperties " _
                                    & "where (Profile.profileid=" & CType(intProfID, String) & ") and (profileproperties.profileid=" & CType(intProfID, String) & ") and (profileproperties.propertyid=properties.propertyid)", MainModule.fbcon)
            objresultset = cmdread.ExecuteReader()
            While objresultset.Read
                txtProfile.Text = objresultset("PROFILENAME")
                txtDescr.Text = objresultset("PROFILEDESC")
                myDataRow = propTable.NewRow
                myDataRow(0) = objresultset("PROPERTYID")
                myDataRow(1) = objresultset("PROPERTYNAME")
                myDataRow(2) = objresultset("PROPERTYDESC")
                myDataRow(3) = objresultset("DATATYPE")
                myDataRow(4) = objresultset("DEFAULTVALUE")
                propTable.Rows.Add(myDataRow)
            End While
            objresultset.Close()
            cmdread.Dispose()
            fbdapprop = New FirebirdSql.Data.Firebird.FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", MainModule.fbcon)
            fbdstprop.Clear()
            fbdapprop.Fill(fbdstprop, "PROPERTIES") 'Fill DataSet
            dgridAvailProp.DataSource = fbdstprop.Tables("PROPERTIES") 'Fill DataGrid DataView One
            dgridViewProp.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            ' A snapshot of the assigned IDs; Val turns each cell value into a number so it
            ' compares equal to the available grid's IDs.
            ReDim aProflst(dgridViewProf.RowCount - 1)
            For i = 0 To dgridViewProf.RowCount - 1
                aProflst(i) = Val(dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("PropertyID")))
            Next
            ' Walks the available rows from the last to the first, so deleting row i never shifts
            ' a row that has not been visited yet.
            For i = dgridViewProp.RowCount - 1 To 0 Step -1
                For t = 0 To aProflst.Length - 1
                    If aProflst(t) = Val(dgridViewProp.GetRowCellValue(i, dgridViewProp.Columns("PROPERTYID"))) Then
                        dgridViewProp.DeleteRow(i)
                    End If
                Next

            Next

            fbdapprop.Dispose()

            'Clear DataSet
            fbdstprop.Dispose()
            dgridViewProp.RefreshData()
            dgridViewProf.RefreshData()

        Catch ereadprofiles As Exception
            If Show_Error = True Then MessageBox.Show(ereadprofiles.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the form without writing anything to the database.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'CANCEL BUTTON IS USED TO CLOSE THE PROPERTY ADDING WINDOW.
        Try

            Me.Close()
            'clear dataset
            fbdstprop.Dispose()

        Catch eCancel As Exception
            If Show_Error = True Then MessageBox.Show(eCancel.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' After the move, both grids focus their first row, so the focus never rests on a deleted
    ''' handle.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'ADD BUTTON MOVES SELECTED PROPERTIES FROM AVAILABLE PROPERTY GRID VIEW TO ASSOCIATED PROPERTIES GRID VIEW
        Try
            addproperty()
            dgridViewProp.MoveFirst()
            dgridViewProf.MoveFirst()
        Catch eAdd As Exception
            If Show_Error = True Then MessageBox.Show(eAdd.ToString)
        End Try
    End Sub
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        'REMOVE BUTTON MOVES SELECTED PROPERTIES FROM ASSOCATED PROPERTY GRID VIEW TO AVAILABLE PROPERTY GRID VIEW

        Try
            removeproperty()
            dgridViewProf.MoveFirst()
            dgridViewProp.MoveFirst()
        Catch eRemove As Exception
            If Show_Error = True Then MessageBox.Show(eRemove.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when the available view has rows. It empties propTable through the grid by
    ''' deleting the focused row once per row, reloads every property into the bound PROPERTIES
    ''' table, and copies each one into propTable with a single-space default. It then empties the
    ''' available view by deleting row 0 repeatedly. Any defaults typed in before are replaced.
    ''' </summary>
    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        'ADD ALL BUTTON MOVES ALL THE AVAILABLE PROPERTIES TO ASSOCIATED PROPERTY GRID VIEW
        Dim i As Integer
        Try

            If dgridViewProp.RowCount > 0 Then
                ' The loop bound is evaluated once at the start, so it runs once for each row that
                ' existed then, and each pass deletes whichever row has the focus.
                For i = 0 To dgridViewProf.RowCount - 1
                    dgridViewProf.DeleteRow(dgridViewProf.FocusedRowHandle)
                Next
                fbdapprop = New FirebirdSql.Data.Firebird.FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", MainModule.fbcon)
                fbdstprop.Clear()
                fbdapprop.Fill(fbdstprop, "PROPERTIES") 'Fill DataSet
                fbdapprop.Dispose()
                For i = 0 To fbdstprop.Tables("PROPERTIES").Rows.Count - 1
                    myDataRow = propTable.NewRow
                    myDataRow(0) = fbdstprop.Tables("PROPERTIES").Rows(i)(0)
                    myDataRow(1) = fbdstprop.Tables("PROPERTIES").Rows(i)(1)
                    myDataRow(2) = fbdstprop.Tables("PROPERTIES").Rows(i)(2)
                    myDataRow(3) = fbdstprop.Tables("PROPERTIES").Rows(i)(3)
                    myDataRow(4) = " "
                    propTable.Rows.Add(myDataRow)
                Next
                ' Deleting handle 0 repeatedly, with the count fixed at the start, removes every
                ' row the view had when the loop began.
                For i = 0 To dgridViewProp.RowCount - 1
                    dgridViewProp.DeleteRow(0)
                Next
            End If
            dgridViewProp.RefreshData()
            dgridViewProf.RefreshData()
            dgridViewProf.MoveFirst()

        Catch eaddall As Exception
            If Show_Error = True Then MessageBox.Show(eaddall.ToString)
        End Try
        fbdapprop.Dispose()
    End Sub
    ''' <summary>
    ''' Runs only when the assigned grid has rows. It clears propTable and refills the PROPERTIES
    ''' table bound to the available grid, so the available grid again lists every property and none
    ''' are assigned.
    ''' </summary>
    Private Sub btnRemall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemall.Click
        'REMOVE ALL BUTTON REMOVES ALL ASSOCIATED PROPERTIES TO AVAILABLE PROPERTY GRID VIEW
        Try
            If dgridViewProf.RowCount > 0 Then
                propTable.Rows.Clear()
                dgridViewProf.RefreshData()
                propTable.AcceptChanges()
                fbdapprop = New FirebirdSql.Data.Firebird.FbDataAdapter("Select PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE from PROPERTIES", MainModule.fbcon)
                fbdstprop.Clear()
                fbdapprop.Fill(fbdstprop, "PROPERTIES") 'Fill DataSet
                fbdapprop.Dispose()
            End If

            'Clear DataSet
            fbdstprop.Dispose()
            dgridViewProp.RefreshData()
            dgridViewProf.RefreshData()
            dgridViewProp.MoveFirst()
        Catch eREMALL As Exception
            If Show_Error = True Then MessageBox.Show(eREMALL.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Save first requires a non-blank trimmed name (message A19) and at least one assigned row
    ''' (message A20). In edit mode it checks for duplicates while excluding the profile itself,
    ''' deletes all of the profile's links, updates the profile and reinserts one link per grid row.
    ''' In add mode it takes a new ID, checks for duplicates, calls ADDPROFILE and inserts the
    ''' links. Each step runs as its own command on MainModule.fbcon. A caught exception still
    ''' reaches Me.Close, while the validation exits leave the form open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'SAVE BUTTON DOES ADD / EDIT MODES SAVING
        Dim i As Integer
        Dim strdefaultvalue As String
        Dim intpropertyid As Integer
        Dim fbdaprop As FbDataAdapter
        Dim cmdadd As FbCommand

        Try
            fbdaprop = New FbDataAdapter("select *from PROFILE", MainModule.fbcon)
            If txtProfile.Text.Trim = "" Then
                XtraMessageBox.Show(Message("A19"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtProfile.Focus()
                Exit Sub
            End If
            If intSaveMode = 2 Then
                If dgridViewProf.RowCount > 0 Then
                    ' intProfID is passed as a string to namevalidation, which puts it into the
                    ' profileid comparison.
                    If namevalidation(intProfID) = True Then
                        Exit Sub
                    End If
                    ' Deleting all existing links before reinserting them makes the stored set,
                    ' order and defaults match the grid exactly, including rows that were removed
                    ' or moved.
                    fbdaprop.DeleteCommand = New FbCommand("Delete from PROFILEPROPERTIES where profileid = " & intProfID & " ", MainModule.fbcon)
                    fbdaprop.DeleteCommand.ExecuteNonQuery()

                    Dim objedit As New FbCommand("UPDATEPROFILE", MainModule.fbcon)   '(PFID,PFNAME,PFDESC)
                    With objedit
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add("@PFID", intProfID)
                        .Parameters.Add("@PFNAME", Trim(txtProfile.Text))
                        .Parameters.Add("@PFDESC", Trim(txtDescr.Text))
                        .ExecuteNonQuery()
                        .Dispose()
                    End With
                    For i = 0 To dgridViewProf.RowCount - 1
                        intpropertyid = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("PropertyID"))
                        ' Resetting to Nothing on each pass stops a previous row's default from
                        ' carrying over. A null cell is stored as an empty string through & "".
                        strdefaultvalue = Nothing
                        If IsDBNull(dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Default Value"))) = False Then
                            strdefaultvalue = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Default Value"))
                        End If
                        fbdaprop.InsertCommand = New FbCommand("insert into PROFILEPROPERTIES (PROFILEID,PROPERTYID,DEFAULTVALUE) VALUES(@PROFID,@PROPID,@DEFVAL)", MainModule.fbcon)
                        fbdaprop.InsertCommand.Parameters.Add("@PROFID", CInt(intProfID))
                        fbdaprop.InsertCommand.Parameters.Add("@PROPID", intpropertyid)
                        fbdaprop.InsertCommand.Parameters.Add("@DEFVAL", strdefaultvalue & "")
                        fbdaprop.InsertCommand.ExecuteNonQuery()
                        fbdaprop.InsertCommand.Dispose()
                    Next i
                Else
                    XtraMessageBox.Show(Message("A20"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                ' The ID is computed before the name check, so a rejected duplicate name takes no
                ' database slot; the next save computes the ID again.
                intNewProfID = autogenerates()
                If namevalidation() = True Then
                    Exit Sub
                End If
                If dgridViewProf.RowCount > 0 Then
                    cmdadd = New FbCommand("ADDPROFILE", MainModule.fbcon)     '(@PRID,@PNAME,@PDESC)
                    With cmdadd
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add("@PRID", intNewProfID)
                        .Parameters.Add("@PNAME", Trim(txtProfile.Text))
                        .Parameters.Add("@PDESC", Trim(txtDescr.Text))

                        .ExecuteNonQuery()
                        .Dispose()
                    End With
                    For i = 0 To dgridViewProf.RowCount - 1
                        intpropertyid = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("PropertyID"))
                        strdefaultvalue = Nothing
                        If IsDBNull(dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Default Value"))) = False Then
                            strdefaultvalue = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Default Value"))
                        End If
                        ' Every link row reuses intNewProfID, so it must be the same value passed
                        ' to ADDPROFILE above.
                        fbdaprop.InsertCommand = New FbCommand("insert into PROFILEPROPERTIES (PROFILEID,PROPERTYID,DEFAULTVALUE) VALUES(@PROFID,@PROPID,@DEFVAL)", MainModule.fbcon)
                        fbdaprop.InsertCommand.Parameters.Add("@PROFID", intNewProfID)
                        fbdaprop.InsertCommand.Parameters.Add("@PROPID", intpropertyid)
                        fbdaprop.InsertCommand.Parameters.Add("@DEFVAL", strdefaultvalue & "")
                        fbdaprop.InsertCommand.ExecuteNonQuery()
                        fbdaprop.InsertCommand.Dispose()
                    Next i
                Else
                    XtraMessageBox.Show(Message("A20"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            End If
        Catch eSave As Exception
            If Show_Error = True Then MessageBox.Show(eSave.ToString)
        Finally
            If fbdaprop IsNot Nothing Then fbdaprop.Dispose()
        End Try

        fbdapprop.Dispose()

        'Clear DataSet
        fbdstprop.Dispose()
        Me.Close()

    End Sub
    Private Sub dgridAvailProp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridAvailProp.DoubleClick

    End Sub
    Private Sub dgridAssinProp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridAssinProp.DoubleClick

    End Sub
    ''' <summary>
    ''' Moves the focused row up one place by removing the row above it and inserting a copy just
    ''' after the focused row. For example, with A,B,C and focus on B (i=1), removing A gives B,C,
    ''' inserting A at 1 gives B,A,C, and focus moves to 0, which is B. This relies on the grid's
    ''' row handles matching propTable positions.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Dim propertyId As Integer
        Dim pname, pdesc, pdatatype, pdefaultvalue As String
        Try


            'UP IS USED MOVES PROPERTIES IN THE ASSOCIATED PROPERTY GRID ONE PLACE UP BASED ON THE SELECTED PROPERTY.
            If dgridViewProf.SelectedRowsCount = 1 Then
                ' Multi-select is switched off here so that a single focused row drives the move;
                ' the GotFocus handler switches it back on.
                dgridViewProf.OptionsSelection.MultiSelect = False
                Dim i As Integer = dgridViewProf.FocusedRowHandle
                If i <> 0 Then
                    propertyId = dgridViewProf.GetRowCellValue(i - 1, dgridViewProf.Columns("PropertyID"))
                    pname = dgridViewProf.GetRowCellValue(i - 1, dgridViewProf.Columns("Property Name"))
                    pdesc = dgridViewProf.GetRowCellValue(i - 1, dgridViewProf.Columns("Description"))
                    pdatatype = dgridViewProf.GetRowCellValue(i - 1, dgridViewProf.Columns("Data Type"))
                    pdefaultvalue = dgridViewProf.GetRowCellValue(i - 1, dgridViewProf.Columns("Default Value"))
                    myDataRow = propTable.NewRow
                    myDataRow(0) = propertyId
                    myDataRow(1) = pname
                    myDataRow(2) = pdesc
                    myDataRow(3) = pdatatype
                    myDataRow(4) = pdefaultvalue
                    propTable.Rows.RemoveAt(i - 1)
                    propTable.AcceptChanges()
                    propTable.Rows.InsertAt(myDataRow, i)
                    propTable.AcceptChanges()
                    dgridViewProf.RefreshData()
                    dgridViewProf.FocusedRowHandle = i - 1
                End If
            End If
        Catch eUP As Exception
            If Show_Error = True Then MessageBox.Show(eUP.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the focused row down one place by removing it and inserting a copy one position later.
    ''' For example, with A,B,C and focus on B (i=1), removing B gives A,C, inserting at 2 gives
    ''' A,C,B, and focus moves to 2. The last row is skipped, because it cannot move down.
    ''' </summary>
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Dim propertyId As Integer
        Dim pname, pdesc, pdatatype, pdefaultvalue As String

        Try
            'DOWN IS USED MOVES PROPERTIES IN THE ASSOCIATED PROPERTY GRID ONE PLACE DOWN BASED ON THE SELECTED PROPERTY.
            If dgridViewProf.SelectedRowsCount = 1 Then
                dgridViewProf.OptionsSelection.MultiSelect = False
                ' The handle is held in a Short here, so this path assumes the assigned list stays
                ' within Short range.
                Dim i As Short = dgridViewProf.FocusedRowHandle
                If i <> dgridViewProf.RowCount - 1 Then
                    propertyId = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("PropertyID"))
                    pname = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Property Name"))
                    pdesc = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Description"))
                    pdatatype = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Data Type"))
                    pdefaultvalue = dgridViewProf.GetRowCellValue(i, dgridViewProf.Columns("Default Value"))
                    myDataRow = propTable.NewRow
                    myDataRow(0) = propertyId
                    myDataRow(1) = pname
                    myDataRow(2) = pdesc
                    myDataRow(3) = pdatatype
                    myDataRow(4) = pdefaultvalue
                    propTable.Rows.RemoveAt(i)
                    propTable.AcceptChanges()
                    propTable.Rows.InsertAt(myDataRow, i + 1)
                    propTable.AcceptChanges()
                    dgridViewProf.RefreshData()
                    dgridViewProf.FocusedRowHandle = i + 1
                End If
            End If
        Catch eDOWN As Exception
            If Show_Error = True Then MessageBox.Show(eDOWN.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Turns multi-select back on whenever the assigned grid gains focus, which undoes the
    ''' single-select that the up and down handlers set.
    ''' </summary>
    Private Sub dgridViewProf_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridViewProf.GotFocus
        dgridViewProf.OptionsSelection.MultiSelect = True
    End Sub
    ''' <summary>
    ''' Picks the Default Value editor from the row's Data Type in column index 3. Date gets a
    ''' short-date editor and records the row for CellValueChanged. Numeric gets an integer spin
    ''' editor. Static gets a combo box filled from PROPERTYVALUE for that row's ID, with text entry
    ''' hidden so only the listed values can be picked. Any other type keeps the grid's default
    ''' editor.
    ''' </summary>
    Private Sub dgridViewProf_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles dgridViewProf.CustomRowCellEdit
        'DEFAULT VALUE IS BASED ON PROPERTY TYPE AND DISPLAY ACCORDINGLY 

        Try
            If e.Column.FieldName = "Default Value" Then
                If dgridViewProf.GetRowCellValue(e.RowHandle, dgridViewProf.Columns(3)) = "Date" Then
                    dtpTemp = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
                    inthandle = e.RowHandle
                    blnhandle = True

                    ' The "d" mask limits the editor to the short date format.
                    dtpTemp.Mask.EditMask = "d" ' this for only show Short Date
                    e.RepositoryItem = dtpTemp


                ElseIf dgridViewProf.GetRowCellValue(e.RowHandle, dgridViewProf.Columns(3)) = "Numeric" Then
                    Dim spinhandler(1) As String
                    spnNum = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                    e.RepositoryItem = spnNum
                    spnNum.IsFloatValue = False

                ElseIf dgridViewProf.GetRowCellValue(e.RowHandle, dgridViewProf.Columns(3)) = "Static" Then
                    cmbTemp = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    cmbTemp.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                    ' The grid raises this event for cells as it needs their editor, so this query
                    ' runs on each such request for a Static row.
                    Dim cmdstatic As New FbCommand("Select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID =" & dgridViewProf.GetRowCellValue(e.RowHandle, dgridViewProf.Columns(0)), MainModule.fbcon)
                    Dim objresultset As FbDataReader
                    objresultset = cmdstatic.ExecuteReader
                    While (objresultset.Read)
                        cmbTemp.Items.Add(objresultset("PROPERTYVALUE"))
                    End While
                    e.RepositoryItem = cmbTemp
                    objresultset.Close()
                    cmdstatic.Dispose()
                End If
            End If
        Catch edgridViewProf_customrowcelledit As Exception
            If Show_Error = True Then MessageBox.Show(edgridViewProf_customrowcelledit.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' When blnhandle is set, the Default Value of row inthandle is cut at the first space and only
    ''' the first part is kept. For example, a date followed by a space and a time keeps just the
    ''' date text. Then every change is checked with MainModule.CheckPropertyValue, and if it
    ''' returns True the value is cleared and message A33 is shown.
    ''' </summary>
    Private Sub dgridViewProf_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles dgridViewProf.CellValueChanged

        Dim strid As String
        Dim handler(2) As String
        Try
            If blnhandle = True Then
                If IsDBNull(dgridViewProf.GetRowCellValue(inthandle, "Default Value")) = False Then
                    strid = dgridViewProf.GetRowCellValue(inthandle, "Default Value")
                    If strid <> Nothing Then
                        'FOR GETTING VALUE FROM COMBO FOR THE SELECTED ROW
                        handler = strid.Split(" "c)
                        ' The flag is cleared before SetRowCellValue, because that call raises
                        ' this event again; with the flag already off, the nested call skips the
                        ' trim.
                        blnhandle = False
                        dgridViewProf.SetRowCellValue(inthandle, "Default Value", handler(0))
                    Else
                        blnhandle = False
                    End If
                Else
                    blnhandle = False
                End If
            End If
            Try
                ' IF ENTERED WRONG VALUE IN DEFAULT VALUE COLUMN IT ALERTS
                If MainModule.CheckPropertyValue(dgridViewProf.GetRowCellValue(e.RowHandle, "Default Value").ToString()) Then
                    dgridViewProf.SetRowCellValue(e.RowHandle, "Default Value", "")
                    XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try

        Catch edgridViewProf_CellValueChanged As Exception
            If Show_Error = True Then MessageBox.Show(edgridViewProf_CellValueChanged.ToString)
        End Try
    End Sub

End Class
