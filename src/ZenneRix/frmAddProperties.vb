' Adds or edits one row of PROPERTIES in a Firebird database. A property is either user-defined,
' with a data type (Text, Date or Numeric), or static, with a fixed list of allowed values kept in
' PROPERTYVALUE. The save mode and property ID given to the constructor are read on Load: mode 2
' loads the existing row and its values, and any other mode starts in user-defined layout. The two
' radio groups act as one exclusive choice that switches between pnlData and pnlStatic. The value
' list changes only in memory through Add/Update, Edit/Cancel and Delete, and the database is
' written only when Save validates and calls one of four writer routines.
Imports FirebirdSql.Data.Firebird
Public Class frmAddProperties
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
    Dim blnflag As Boolean = True
    ''' <summary>
    ''' Set False when a list item enters edit through btnEdit and set back to True once btnAdd or
    ''' Enter applies the update.
    ''' </summary>
    Dim blnflag2 As Boolean = True
    ''' <summary>
    ''' Next PROPERTYID for a new property. It is passed to NEWPROPERTY and also used as PROPERTYID
    ''' for the static values inserted with it.
    ''' </summary>
    Dim intNewPropID As Integer
    Private intSaveMode As Short ' Save Mode 1 - Add , 2 - Edit
    Private intPropID As Short ' Property ID
    ''' <summary>
    ''' Set True by readproperties when PROPERTYFLAG is "1". readpropertyvalues reads it afterwards,
    ''' so readproperties must run first.
    ''' </summary>
    Dim blnUserDefined As Boolean
#Region " Constructors/Destructors "
    ''' <summary>
    ''' Stores the mode and ID before InitializeComponent. The Load handler reads them, so they must
    ''' be set before the form is shown. An add caller can omit the ID and leave it 0.
    ''' </summary>
    Public Sub New(ByVal intSaveMode As Short, Optional ByVal intPropID As Short = 0)
        MyBase.New()
        Me.intSaveMode = intSaveMode
        Me.intPropID = intPropID
        InitializeComponent()
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Switches to user-defined. If static was selected, it clears that group, enables the data
    ''' panel and disables the static panel and value list. In mode 2 it returns at once, so the
    ''' kind read on load cannot be changed. Exceptions are swallowed without a message.
    ''' </summary>
    Private Sub rdoUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoUser.Click
        Try
            If intSaveMode = 2 Then Exit Sub
            If rdoStatic.SelectedIndex = 0 Then
                rdoStatic.SelectedIndex = -1
                pnlData.Enabled = True
                pnlStatic.Enabled = False
                lbxValue.Enabled = False
            End If
            ' Each radio group holds one item, so index 0 means chosen and -1 means not chosen.
            ' Setting 0 again keeps it chosen when it is clicked a second time.
            rdoUser.SelectedIndex = 0
            lbxValue.BackColor = txtAdd.BackColor
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of rdoUser_Click for static. Edit and Delete start disabled because no list item is
    ''' selected yet. lbxValue_Click or GotFocus enables them later.
    ''' </summary>
    Private Sub rdoStatic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoStatic.Click
        Try
            If intSaveMode = 2 Then Exit Sub
            If rdoUser.SelectedIndex = 0 Then
                rdoUser.SelectedIndex = -1
                pnlStatic.Enabled = True
                btnEdit.Enabled = False
                btnDelete.Enabled = False
                pnlData.Enabled = False
                lbxValue.Enabled = True
            End If
            rdoStatic.SelectedIndex = 0
            lbxValue.BackColor = txtAdd.BackColor
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Order of steps: require a non-blank name, reject a duplicate name, then run one of four
    ''' writers chosen by the radio selection and the save mode. Each writer rethrows its errors, so
    ''' the form closes only when the write succeeds.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Computed on every Save click, including edits and clicks that fail validation. Only the
        ' add paths read intNewPropID.
        intNewPropID = autogenerates()
        Try
            If txtProperty.Text.Trim = "" Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A18"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtProperty.Focus()
                Exit Sub
            End If
            ' Only index 0 counts as user-defined. Any other state, including both groups at -1,
            ' takes the static branch.
            If rdoUser.SelectedIndex = 0 Then
                'User Defined
                If intSaveMode = 2 Then
                    ' The Short ID is converted to the String parameter (for example 7 becomes
                    ' "7"). The check then skips this record's own row, so an edit can keep its
                    ' current name.
                    If namevalidation(intPropID) Then Exit Sub
                    edituserdata()
                Else
                    ' With no argument, strID is empty, so any existing property with the same
                    ' name in any letter case blocks the add.
                    If (namevalidation()) Then Exit Sub
                    adduserdata()
                End If
            Else
                'Static
                If intSaveMode = 2 Then
                    If namevalidation(intPropID) Then Exit Sub
                    editstaticdata()
                Else
                    If namevalidation() = True Then
                        txtProperty.Focus()
                        Exit Sub
                    End If
                    addstaticdata()
                End If
            End If
            ' Reached only when the chosen writer returned without throwing.
            Me.Close()
        Catch ex As Exception
            ' Writer errors land here after their own optional dump. The message is shown and the
            ' form stays open with its input intact.
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The caption selects the mode. "&amp;Add" appends a new value; the "&amp;Update" caption set
    ''' by btnEdit replaces the selected value. txtAdd_KeyDown repeats this logic for Enter, so any
    ''' change here must be copied there.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            If btnAdd.Text = "&Add" Then
                If txtAdd.Text = "" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtAdd.Focus()
                    Exit Sub
                Else
                    Dim int1 As Integer
                    For int1 = 0 To lbxValue.Items.Count - 1
                        ' Case-insensitive duplicate check against stored items, which are always
                        ' trimmed. For example, " red " becomes "RED", which equals "Red"
                        ' upper-cased, so it is rejected and the box is cleared.
                        If Trim(txtAdd.Text.ToUpper) = lbxValue.Items.Item(int1).ToString.ToUpper Then
                            DevExpress.XtraEditors.XtraMessageBox.Show("Value " & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtAdd.Text = ""
                            txtAdd.Focus()
                            Exit Sub
                        End If
                    Next
                    lbxValue.Items.Add(Trim(txtAdd.Text))
                    txtAdd.Text = ""
                End If
            Else
                ' The list was disabled while editing. Re-enabling it first lets the later Focus
                ' call succeed.
                lbxValue.Enabled = True
                If txtAdd.Text = "" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtAdd.Focus()
                    Exit Sub
                End If
                ' The list was locked during the edit, so SelectedIndex is still the item that
                ' btnEdit copied into txtAdd.
                lbxValue.SetItemValue(Trim(txtAdd.Text), lbxValue.SelectedIndex)
                txtAdd.Text = ""
                btnAdd.Text = "&Add"
                btnEdit.Text = "&Edit"
                ' Focus returns whether the list accepted focus. Gaining focus also raises
                ' lbxValue_GotFocus, which enables the buttons again when items exist.
                If lbxValue.Focus = False Then
                    btnEdit.Enabled = False
                    btnDelete.Enabled = False
                Else
                    btnEdit.Enabled = True
                    btnDelete.Enabled = True
                End If
                blnflag2 = True
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between Edit and Cancel, and does nothing without a selection. Edit copies the
    ''' selected text into txtAdd, renames Add to Update and locks the list. Cancel restores the
    ''' captions, clears the text and leaves the list unchanged.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try
            If lbxValue.SelectedIndex <> -1 Then
                If btnEdit.Text = "&Edit" Then
                    txtAdd.Text = lbxValue.Text
                    txtAdd.Focus()
                    blnflag2 = False
                    btnAdd.Text = "&Update"
                    btnEdit.Enabled = False
                    btnDelete.Enabled = False
                    lbxValue.Enabled = False
                    ' A selection implies at least one item, so the else branch applies: Edit
                    ' stays enabled, relabelled Cancel, and Delete stays off.
                    If lbxValue.ItemCount = 0 Then
                        btnDelete.Enabled = False
                        btnEdit.Enabled = False
                    Else
                        btnEdit.Enabled = True
                        btnDelete.Enabled = False
                        btnEdit.Text = "&Cancel"
                    End If
                Else
                    btnEdit.Text = "&Edit"
                    btnAdd.Text = "&Add"
                    txtAdd.Text = ""
                    btnDelete.Enabled = True
                    lbxValue.Enabled = True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected value from the in-memory list only. The database changes at Save, when
    ''' editstaticdata rewrites all values. Edit and Delete turn off once the list is empty.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If lbxValue.SelectedIndex <> -1 Then
                lbxValue.Items.RemoveAt(lbxValue.SelectedIndex)
                If lbxValue.ItemCount = 0 Then
                    btnDelete.Enabled = False
                    btnEdit.Enabled = False
                Else
                    btnEdit.Enabled = True
                    btnDelete.Enabled = True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' In mode 2 the record is loaded: readproperties first, because readpropertyvalues depends on
    ''' blnUserDefined. Otherwise the form defaults to user-defined with the static panel off.
    ''' </summary>
    Private Sub frmAddProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            If intSaveMode = 2 Then
                readproperties()
                readpropertyvalues()
            Else
                rdoStatic.SelectedIndex = -1
                rdoUser.SelectedIndex = 0
                pnlStatic.Enabled = False
                btnEdit.Enabled = False
                btnDelete.Enabled = False
                lbxValue.BackColor = txtAdd.BackColor
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest PROPERTYID plus one, or 1 when the table is empty. For example, a max of
    ''' 41 returns 42; a NULL max becomes 0 and returns 1.
    ''' </summary>
    Private Function autogenerates() As Integer
        Try
            Dim intid As Integer
            Dim cmdid As New FbCommand("select max(PROPERTYID) from  PROPERTIES", fbcon)
            intid = IIf(IsDBNull(cmdid.ExecuteScalar) = True, 0, cmdid.ExecuteScalar)
            If Not intid = 0 Then
                intid = intid + 1
                cmdid.Dispose()
                Return intid
            Else
                intid = 1
                cmdid.Dispose()
                Return intid
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    Private Function validation() As String
        Try

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Loads name and description by intPropID. A row with flag "1" also gets the user-defined
    ''' layout with the kind locked, and its DATATYPE maps to the combo. "Text" and "Date" map
    ''' directly and anything else shows "Numeric". Other flags leave the layout to
    ''' readpropertyvalues.
    ''' </summary>
    Private Sub readproperties()
        Try
            Dim fbcmd1 As New FbCommand("select PROPERTYID,PROPERTYNAME,PROPERTYDESC,DATATYPE,MAXLENGTH,PROPERTYFLAG from PROPERTIES WHERE PROPERTYID = @PID", fbcon)
            fbcmd1.Parameters.Add("@PID", intPropID)
            Dim fbrProperty As FbDataReader
            fbrProperty = fbcmd1.ExecuteReader()
            While fbrProperty.Read
                If fbrProperty("PROPERTYFLAG") = "1" Then
                    pnlData.Enabled = True
                    rdoUser.Enabled = True
                    pnlStatic.Enabled = False
                    rdoStatic.Enabled = False
                    rdoStatic.SelectedIndex = -1
                    rdoUser.SelectedIndex = 0
                    txtProperty.Text = fbrProperty("PROPERTYNAME")
                    txtDescr.Text = fbrProperty("PROPERTYDESC")
                    If fbrProperty("DATATYPE") = "Text" Then
                        cmbData.Text = "Text"
                    ElseIf fbrProperty("DATATYPE") = "Date" Then
                        cmbData.Text = "Date"
                    Else
                        cmbData.Text = "Numeric"
                    End If
                    lbxValue.BackColor = txtAdd.BackColor
                    blnUserDefined = True
                Else
                    txtProperty.Text = fbrProperty("PROPERTYNAME")
                    txtDescr.Text = fbrProperty("PROPERTYDESC")
                    ' Leaves the loop after the first non-user-defined row.
                    Exit While
                End If
            End While
            fbrProperty.Close()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Joins the property to its PROPERTYVALUE rows with flag '0'. Each row switches to the static
    ''' layout and appends its value, so the list rebuilds in the order the rows are read.
    ''' </summary>
    Private Sub readpropertyvalues()
        Try
            Dim intcnt As Integer
            Dim fbcmdValues As New FbCommand("select p.propertyid,p.propertyname,p.propertydesc,q.propertyvalue from properties p,propertyvalue q WHERE (p.propertyid=q.propertyid) and p.PROPERTYID = @PID and q.PropertyFlag='0'", fbcon)
            fbcmdValues.Parameters.Add("@PID", intPropID)
            Dim fbrValues As FbDataReader
            fbrValues = fbcmdValues.ExecuteReader()
            While fbrValues.Read
                pnlStatic.Enabled = True
                rdoStatic.Enabled = True
                rdoStatic.SelectedIndex = 0
                rdoUser.SelectedIndex = -1
                pnlData.Enabled = False
                rdoUser.Enabled = False
                cmbData.Text = ""
                txtProperty.Text = fbrValues("PROPERTYNAME")
                txtDescr.Text = fbrValues("PROPERTYDESC")
                lbxValue.Items.Add(fbrValues("PROPERTYVALUE"))
            End While
            ' A property not flagged "1" opens in static layout even when it has no value rows.
            ' Without this, a static property with an empty list would show neither layout.
            If blnUserDefined = False Then
                pnlStatic.Enabled = True
                rdoStatic.Enabled = True
                cmbData.Text = ""
                rdoStatic.SelectedIndex = 0
                rdoUser.SelectedIndex = -1
                rdoUser.Enabled = False
                pnlData.Enabled = False
            End If
            ' No item is selected after loading, so Edit and Delete wait for a click or focus on
            ' the list.
            btnEdit.Enabled = False
            btnDelete.Enabled = False
            fbrValues.Close()
            fbcmdValues.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Updates header fields of an existing user-defined property through the UPDATEPROPERTY
    ''' procedure, passing the combo text as the data type. It rethrows so btnSave_Click keeps the
    ''' form open.
    ''' </summary>
    Private Function edituserdata()
        Try
            Dim fbcmd As FbCommand
            fbcmd = New FbCommand("UPDATEPROPERTY", fbcon)
            With fbcmd
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@PID", intPropID)
                .Parameters.Add("@PNAME", Trim(txtProperty.Text))
                .Parameters.Add("@PDESC", Trim(txtDescr.Text))
                .Parameters.Add("@DTYPE", cmbData.Text.Trim)
                .ExecuteNonQuery()
                .Dispose()
            End With

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Creates the header through NEWPROPERTY with intNewPropID. Flag "1" is what readproperties
    ''' later checks to open the record as user-defined.
    ''' </summary>
    Private Function adduserdata()
        Try
            Dim fbcmd As FbCommand
            fbcmd = New FbCommand("NEWPROPERTY", fbcon)
            With fbcmd
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@PID", intNewPropID)
                .Parameters.Add("@PNAME", Trim(txtProperty.Text))
                .Parameters.Add("@PDESC", Trim(txtDescr.Text))
                .Parameters.Add("@DTYPE", cmbData.Text.Trim)
                .Parameters.Add("@PFLG", "1")
                .ExecuteNonQuery()
                .Dispose()
            End With
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
            Throw
        End Try
    End Function

    ''' <summary>
    ''' PID for each inserted PROPERTYVALUE row, taken from Max_ID before every insert.
    ''' </summary>
    Private intPropValueID As Integer
    ''' <summary>
    ''' Rewrites a static property in three steps: update the header with type "Static", delete all
    ''' its value rows, then insert one row per list item. The adapter here only carries the delete
    ''' and insert commands.
    ''' </summary>
    Private Function editstaticdata()
        Try
            Dim fbadp As FbDataAdapter
            Dim fbcmd As FbCommand
            fbadp = New FbDataAdapter("select *from PROPERTYVALUE", fbcon)

            fbcmd = New FbCommand("UPDATEPROPERTY", fbcon)
            With fbcmd
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@PID", intPropID)
                .Parameters.Add("@PNAME", Trim(txtProperty.Text))
                .Parameters.Add("@PDESC", Trim(txtDescr.Text))
                .Parameters.Add("@DTYPE", "Static")
                .ExecuteNonQuery()
                .Dispose()
            End With
            ' Deleting every existing row first makes the table match the list exactly. For
            ' example, stored {A,B,C} with B deleted and C edited to D saves as A and D.
            fbadp.DeleteCommand = New FbCommand("delete from PROPERTYVALUE where PROPERTYID=@PID ", fbcon)
            fbadp.DeleteCommand.Parameters.Add("@PID", intPropID)
            fbadp.DeleteCommand.ExecuteNonQuery()
            Dim int1 As Integer
            For int1 = 0 To lbxValue.Items.Count - 1
                ' Max_ID is queried again inside the loop, once per item, for that row's PID.
                intPropValueID = Max_ID("PID", "PROPERTYVALUE", Nothing)
                ' PROPERTYFLAG '0' matches the filter in readpropertyvalues, so these rows load
                ' back when the property is edited.
                fbadp.InsertCommand = New FbCommand("Insert into PROPERTYVALUE (PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) VALUES(@PID,@PROPID,@PVALUE,'0')", fbcon)
                fbadp.InsertCommand.Parameters.Add("@PID", intPropValueID)
                fbadp.InsertCommand.Parameters.Add("@PROPID", intPropID)
                fbadp.InsertCommand.Parameters.Add("@PVALUE", Trim(lbxValue.Items.Item(int1).ToString))
                fbadp.InsertCommand.ExecuteNonQuery()
            Next

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Inserts the header with flag "0" and type "Static", then one PROPERTYVALUE row per list item
    ''' under intNewPropID. An empty list stores the header only.
    ''' </summary>
    Private Function addstaticdata()
        Try
            Dim fbadp As FbDataAdapter
            Dim fbcmd As FbCommand
            fbadp = New FbDataAdapter("select *from PROPERTYVALUE", fbcon)
            fbcmd = New FbCommand("NEWPROPERTY", fbcon)
            With fbcmd
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@PID", intNewPropID)
                .Parameters.Add("@PNAME", Trim(txtProperty.Text))
                .Parameters.Add("@PDESC", Trim(txtDescr.Text))
                .Parameters.Add("@DTYPE", "Static")
                ' Flag "0" makes readproperties skip the user-defined layout, leaving
                ' readpropertyvalues to show this property as static.
                .Parameters.Add("@PFLG", "0")
                .ExecuteNonQuery()
                .Dispose()
            End With
            Dim int1 As Integer
            For int1 = 0 To lbxValue.Items.Count - 1
                intPropValueID = Max_ID("PID", "PROPERTYVALUE", Nothing)
                fbadp.InsertCommand = New FbCommand("Insert into PROPERTYVALUE (PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) VALUES(@PID,@PROPID,@PVALUE,'0')", fbcon)
                fbadp.InsertCommand.Parameters.Add("@PID", intPropValueID)
                ' Uses the same intNewPropID as the header, so the join in readpropertyvalues
                ' links these values to it.
                fbadp.InsertCommand.Parameters.Add("@PROPID", intNewPropID)
                fbadp.InsertCommand.Parameters.Add("@PVALUE", Trim(lbxValue.Items.Item(int1).ToString))
                fbadp.InsertCommand.ExecuteNonQuery()
            Next
            fbadp.Dispose()
            fbadp.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True when another property already has the name, after showing a message and
    ''' focusing the name box; callers then abort the save. Both sides are upper-cased, so "Size"
    ''' clashes with "SIZE". With strID set, the row with that ID is ignored. If no row matches, the
    ''' function falls through and returns the default False.
    ''' </summary>
    Private Function namevalidation(Optional ByVal strID As String = "") As Boolean
        Try
            Dim fbcmd As FbCommand
            Try
                If strID = "" Then
                    ' An exact comparison, so % and _ typed in the name match only themselves.
                    fbcmd = New FbCommand("select propertyname from PROPERTIES where Upper(propertyname) = @PNAME", fbcon)
                    fbcmd.Parameters.Add("@PNAME", UCase(Trim(txtProperty.Text)))
                Else
                    fbcmd = New FbCommand("select propertyname from PROPERTIES where Upper(propertyname) = @PNAME" & _
                                          " and propertyid <> @PID", fbcon)
                    fbcmd.Parameters.Add("@PNAME", UCase(Trim(txtProperty.Text)))
                    fbcmd.Parameters.Add("@PID", strID)
                End If
                ' ExecuteScalar gives Nothing when no row matches and DBNull for a NULL name.
                ' Either one counts as no clash.
                If Not (fbcmd.ExecuteScalar Is DBNull.Value Or fbcmd.ExecuteScalar Is Nothing) Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A13"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtProperty.Focus()
                    fbcmd.Dispose()
                    Return True
                End If
            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString())
            Finally
            End Try
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Enables Edit and Delete whenever the list has items. btnEdit and btnDelete check
    ''' SelectedIndex themselves, so a click with nothing selected is harmless.
    ''' </summary>
    Private Sub lbxValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxValue.Click
        If lbxValue.ItemCount > 0 Then
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        Else
            btnEdit.Enabled = False
            btnDelete.Enabled = False
        End If
    End Sub

    Private Sub lbxValue_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxValue.DoubleClick
    End Sub

    ''' <summary>
    ''' Also raised by the Focus call after an update, which is how the buttons come back on there.
    ''' </summary>
    Private Sub lbxValue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxValue.GotFocus
        If lbxValue.ItemCount > 0 Then
            btnEdit.Enabled = True
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter in the value box runs the same Add/Update logic as btnAdd_Click. Keep the two copies
    ''' in step.
    ''' </summary>
    Private Sub txtAdd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAdd.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If btnAdd.Text = "&Add" Then
                    If txtAdd.Text = "" Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtAdd.Focus()
                        Exit Sub
                    Else
                        Dim int1 As Integer
                        For int1 = 0 To lbxValue.Items.Count - 1
                            If Trim(txtAdd.Text.ToUpper) = lbxValue.Items.Item(int1).ToString.ToUpper Then
                                DevExpress.XtraEditors.XtraMessageBox.Show("Value " & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                txtAdd.Text = ""
                                txtAdd.Focus()
                                Exit Sub
                            End If
                        Next
                        lbxValue.Items.Add(Trim(txtAdd.Text))
                        txtAdd.Text = ""
                    End If
                Else
                    lbxValue.Enabled = True
                    If txtAdd.Text = "" Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtAdd.Focus()
                        Exit Sub
                    End If
                    lbxValue.SetItemValue(Trim(txtAdd.Text), lbxValue.SelectedIndex)
                    txtAdd.Text = ""
                    btnAdd.Text = "&Add"
                    btnEdit.Text = "&Edit"
                    If lbxValue.Focus = False Then
                        btnEdit.Enabled = False
                        btnDelete.Enabled = False
                    Else
                        btnEdit.Enabled = True
                        btnDelete.Enabled = True
                    End If
                    blnflag2 = True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub cmbData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbData.Leave
    End Sub

    Private Sub txtDescr_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescr.Leave
    End Sub

    ''' <summary>
    ''' The Up or Down arrow applies the same switch as rdoUser_Click, including the early return in
    ''' edit mode.
    ''' </summary>
    Private Sub rdoUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rdoUser.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            Try
                If intSaveMode = 2 Then Exit Sub
                If rdoStatic.SelectedIndex = 0 Then
                    rdoStatic.SelectedIndex = -1
                    pnlData.Enabled = True
                    pnlStatic.Enabled = False
                    lbxValue.Enabled = False
                End If
                rdoUser.SelectedIndex = 0
                lbxValue.BackColor = txtAdd.BackColor
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirror of rdoStatic_Click for keyboard selection. Space also triggers it here, unlike
    ''' rdoUser_KeyUp.
    ''' </summary>
    Private Sub rdoStatic_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rdoStatic.KeyUp
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Space Or e.KeyCode = Keys.Up Then
            Try
                If intSaveMode = 2 Then Exit Sub
                If rdoUser.SelectedIndex = 0 Then
                    rdoUser.SelectedIndex = -1
                    pnlStatic.Enabled = True
                    btnEdit.Enabled = False
                    btnDelete.Enabled = False
                    pnlData.Enabled = False
                    lbxValue.Enabled = True
                End If
                rdoStatic.SelectedIndex = 0
                lbxValue.BackColor = txtAdd.BackColor
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
