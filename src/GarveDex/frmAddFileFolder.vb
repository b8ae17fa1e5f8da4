' Runs an import dialog that collects a file name, a description and a profile's property values
' before a document is added to a folder. Loading fills the profile combo, picks the folder's
' default profile and calls FillProfile, which binds that profile's properties to the grid and
' then FillStaticTextData attaches a lookup of stored PROPERTYVALUE rows. Grid events pick an
' editor per data type, narrow the lookup to the row's property, drop time parts from dates and
' cap values at 150 characters. OK copies each row into a shared list, stores new Text values in
' the database and publishes the chosen profile, while any other close sets blnCancel. Most
' handlers end in an empty Catch, so failures are silently ignored.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports FirebirdSql.Data.Firebird

Public Class frmAddFileFolder
    Public collFolder As Collection = New Collection
    Dim pnt As Integer
    Dim firstFileCount As Integer
    Dim filessize As Long
    Dim strParentpath As String
    ''' <summary>
    ''' Profile whose properties are in the grid; GetProfile and FillProfile set it and OK publishes
    ''' it to intProfileId or intProId.
    ''' </summary>
    Dim intPFID As Integer
    ''' <summary>
    ''' GetParentID replaces a tag starting with "DR" by the matching FOLDERID, so after that call
    ''' it can hold a folder id instead of a header.
    ''' </summary>
    Public strPTag As String

    Private WithEvents lkpProperty As RepositoryItemLookUpEdit
    Dim cmbTemp As RepositoryItemComboBox
    Dim dtpTemp As RepositoryItemDateEdit
    Dim spnNum As RepositoryItemSpinEdit
    Dim dsFileDetails As New DataSet
    Dim blnMode As Boolean
    ''' <summary>
    ''' Decides whether OK fills arrProperty and intProfileId or arrPro, intProId, strDesc and
    ''' strFileName.
    ''' </summary>
    Dim blnMail As Boolean
    ''' <summary>
    ''' Becomes True only at the end of a successful OK, so the Closed handler can tell OK from any
    ''' other way of closing.
    ''' </summary>
    Dim blnOkCancel As Boolean
    ''' <summary>
    ''' Row handle and flag left by CustomRowCellEdit for a Date row; CellValueChanged uses them
    ''' once to cut the time off that row's value.
    ''' </summary>
    Dim inthandle As Short
    Dim blnhandle As Boolean
    Dim strSql As String = ""
    ''' <summary>
    ''' In-memory copy of PROPERTYVALUE behind the lookup editor; values typed in the lookup are
    ''' added here before they reach the database.
    ''' </summary>
    Dim dsproperty As New DataSet
    ''' <summary>
    ''' Holds the active lookup editor captured in ShownEditor, so its ProcessNewValue event reaches
    ''' lkpEdit_ProcessNewValue.
    ''' </summary>
    Private WithEvents lkpEdit As LookUpEdit
    Dim drProp As DataRowView
    Dim strPropValue As String = ""
    Dim intPropID As Integer
    Dim intPropValueId As Integer
    Private fbCmdTemp As FbCommand
    ''' <summary>
    ''' Property id of the grid row the OK loop is working on, used in CheckPropertyExists and the
    ''' PROPERTYVALUE insert.
    ''' </summary>
    Private intPRID As Integer

    ''' <summary>
    ''' Leaves blnMail False, so OK writes into arrPro and the non-mail shared variables.
    ''' </summary>
    Public Sub New(ByVal strPath As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        strParentpath = strPath
    End Sub
    ''' <summary>
    ''' mail picks which shared results OK fills; a supplied file name is trimmed and shown in
    ''' txtFileName.
    ''' </summary>
    Public Sub New(ByVal strPath As String, ByVal mode As Boolean, ByVal mail As Boolean, Optional ByVal strFileName As String = Nothing)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        blnMode = mode
        blnMail = mail
        strParentpath = strPath
        If Not (strFileName Is Nothing) Then
            txtFileName.Text = strFileName.Trim()
        End If
    End Sub

#Region "Get the profile "
    ''' <summary>
    ''' The combo gets one ComboItem per profile row, then the folder's default profile is selected
    ''' and its properties are loaded.
    ''' </summary>
    Private Sub GetProfile()
        Dim fbcmd As FbCommand
        Dim fbDr As FbDataReader
        Try
            'selects all profiles from PROFILE table
            fbcmd = New FbCommand("Select PROFILEID,PROFILENAME from PROFILE", fbcon)
            fbDr = fbcmd.ExecuteReader
            Dim profileid As Integer
            cmbProfile.Properties.Items.Clear()
            While fbDr.Read
                cmbProfile.Properties.Items.Add(New ComboItem(fbDr("PROFILENAME"), fbDr("PROFILEID")))
            End While
            're sets the combo to default profile
            fbcmd = New FbCommand("select profileid,profilename from profile where profileid=(Select profileid from folderProfile where folderid=@FOLDERID and DefaultProfile='1')", fbcon)
            ' The folder id is the text after the last backslash, so "Root\12" gives "12"; with no
            ' backslash LastIndexOf returns -1 and the whole path is used.
            fbcmd.Parameters.Add("@FOLDERID", strParentpath.Substring(strParentpath.LastIndexOf("\") + 1))
            fbDr = fbcmd.ExecuteReader
            If fbDr.Read Then
                cmbProfile.Text = fbDr("PROFILENAME")
                profileid = fbDr("PROFILEID")
                intPFID = profileid
            End If
            'now the Profile will be populated
            FillProfile(profileid)
            're release
            fbcmd.Dispose()
            fbDr.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Get the PID for folder structure"

    ''' <summary>
    ''' Only tags whose first two characters are "DR" are resolved; a tag shorter than two
    ''' characters throws in Substring, the empty Catch absorbs it and strPTag stays unchanged.
    ''' </summary>
    Private Sub GetParentID()
        Dim fbcmd As FbCommand
        Try
            If strPTag.Substring(0, 2).Trim = "DR" Then
                'gets the id from FOLDERSTRUCTURE 
                fbcmd = New FbCommand("select FOLDERID from FOLDERSTRUCTURE where FOLDERHEADER =@FOLDERHEADER", fbcon)
                fbcmd.Parameters.Add("@FOLDERHEADER", strPTag.Trim)
                strPTag = fbcmd.ExecuteScalar()
                're release
                fbcmd.Dispose()
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Form load "

    Private Sub frmAddFileFolder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo and grid are filled when the form loads, not in the constructors.
        Me.Text = strDPETitle.ToString & " - Import Document(s)"
        GetProfile()

    End Sub

#End Region

#Region "Cancel button "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            blnOkCancel = False
            ' Shared flag read outside this form to know the import was abandoned.
            blnCancel = True
            Close()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "OK button "

    ''' <summary>
    ''' Validates the name, turns each grid row into a ComboItem of property id and value, and
    ''' publishes the results to shared variables before closing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim arrSplit() As String
        Dim k As Short = 0
        ' The same nine characters are blocked while typing in txtFileName_KeyPress; this check
        ' also catches pasted text.
        Dim strInvalidChars As String = "/\<>:?*|" & ChrW(34)
        Dim strMDesc As String
        Dim strProp As String
        Try
            ' The name is checked only while the name box is visible, so a dialog that hides it
            ' skips name validation.
            If txtFileName.Visible = True Then
                If Checkstring(txtFileName.Text.Trim, strInvalidChars) = True Then
                    XtraMessageBox.Show(Me, "\/:*?<>|" & Chr(34) & " characters cannot be used in a file or folder name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If txtFileName.Text.Trim = "" Then
                    XtraMessageBox.Show("Enter a file name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If InStr(strParentpath, "\", CompareMethod.Text) <> 0 Then
                        strMDesc = strParentpath.Substring(strParentpath.LastIndexOf("\") + 1)
                    Else
                        strMDesc = strParentpath
                    End If
                End If
            End If

            ' A new list is made on every OK, so values from an earlier import are dropped.
            If blnMail = True Then
                arrProperty = New ArrayList
            Else
                arrPro = New ArrayList
            End If

            ' Columns follow the FillProfile query: 0 is PROPERTYID, 2 is DEFAULTVALUE and 3 is
            ' DATATYPE.
            While k < GridViewProp.RowCount
                intPRID = GridViewProp.GetRowCellValue(k, GridViewProp.Columns(0))
                ' For Date rows only the text before the first space is kept, so a stored date
                ' with a time part is reduced to its date.
                If GridViewProp.GetRowCellValue(k, GridViewProp.Columns(3)) = "Date" Then
                    If IsDBNull(GridViewProp.GetRowCellValue(k, GridViewProp.Columns(2))) Then
                        strProp = ""
                    Else
                        If GridViewProp.GetRowCellValue(k, GridViewProp.Columns(2)) = "" Then
                            strProp = ""
                        Else
                            strProp = GridViewProp.GetRowCellValue(k, GridViewProp.Columns(2))
                            arrSplit = New String(2) {}
                            arrSplit = strProp.Split(" ")
                            strProp = arrSplit(0).ToString
                        End If
                    End If
                ElseIf GridViewProp.GetRowCellValue(k, GridViewProp.Columns(3)) = "Text" Then
                    ' Text rows read the display text because the lookup's value member is PID
                    ' while its display member is the property value itself.
                    If IsDBNull(GridViewProp.GetRowCellDisplayText(k, GridViewProp.Columns(2))) Then
                        strProp = ""
                    Else
                        If GridViewProp.GetRowCellDisplayText(k, GridViewProp.Columns(2)) = "" Then
                            strProp = ""
                        Else
                            strProp = GridViewProp.GetRowCellDisplayText(k, GridViewProp.Columns(2))
                            ' The match ignores case and surrounding spaces; only a value not yet
                            ' stored for this property is inserted, with PROPERTYFLAG '1'.
                            If CheckPropertyExists(strProp, intPRID) Then
                                strProp = GridViewProp.GetRowCellDisplayText(k, GridViewProp.Columns(2))
                            Else
                                Dim intPId As Integer = Max_ID("PID", "PROPERTYVALUE")
                                strSql = "Insert into PROPERTYVALUE(PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) values(" & intPId & "," & intPRID & ",@PROPVALUE,'1')"
                                fbCmdTemp = New FbCommand(strSql, fbcon)
                                fbCmdTemp.Parameters.Add("@PROPVALUE", strProp)
                                fbCmdTemp.ExecuteNonQuery()
                            End If
                        End If
                    End If
                Else
                    ' Other data types, such as Numeric, are taken as displayed without any
                    ' database work.
                    strProp = GridViewProp.GetRowCellDisplayText(k, GridViewProp.Columns(2))
                End If

                If blnMail = True Then
                    arrProperty.Add(New ComboItem(GridViewProp.GetRowCellValue(k, GridViewProp.Columns(0)), strProp))
                Else
                    arrPro.Add(New ComboItem(GridViewProp.GetRowCellValue(k, GridViewProp.Columns(0)), strProp))
                End If
                k = k + 1
            End While
            ' Set only after every row is copied, so an exception in the loop leaves the form open
            ' and the Closed handler still treats a later close as a cancel.
            blnOkCancel = True
            If blnMail = True Then
                intProfileId = intPFID
            Else
                intProId = intPFID
                strDesc = txtDesc.Text.Trim
                strFileName = txtFileName.Text.Trim
            End If

            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Check the same property value exists "

    ''' <summary>
    ''' Compares the trimmed, upper-cased value with stored values of the same property, doubling
    ''' single quotes so they stay inside the literal; with no match the function ends without a
    ''' Return and yields False.
    ''' </summary>
    Private Function CheckPropertyExists(ByVal strPropValue As String, ByVal intPropID As Integer) As Boolean
        Dim fbCmd As FbCommand
        Try
            fbCmd = New FbCommand("select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID=" & intPropID & " and  Upper(PROPERTYVALUE) = '" & Replace(UCase(Trim(strPropValue)), "'", "''") & "'", fbcon)
            ' Or evaluates both sides, so the query is run twice.
            If Not (fbCmd.ExecuteScalar Is DBNull.Value Or fbCmd.ExecuteScalar Is Nothing) Then
                fbCmd.Dispose()
                Return True
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Profile changed "

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try
            ' Picking another profile reloads the grid with that profile's properties and makes it
            ' the one OK publishes.
            FillProfile(CType(Me.cmbProfile.SelectedItem, ComboItem).GetUserId())
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Fill the Profile grid"

    ''' <summary>
    ''' Rebinds the grid to the properties of one profile, then rebuilds the lookup editor for the
    ''' value column.
    ''' </summary>
    Private Sub FillProfile(ByVal intProfID As Integer)
        Dim ds As New DataSet
        Dim dapt As FbDataAdapter
        Dim strSql As String
        Try
            ' Stored first so OK publishes the profile that is shown even if loading fails later.
            intPFID = intProfID
            ' Column order in this query sets the indexes 0 to 3 used by the grid events and the
            ' OK loop.
            strSql = "select P.PROPERTYID,P.PROPERTYNAME,S.DEFAULTVALUE,P.DATATYPE  FROM PROPERTIES P, PROFILEPROPERTIES S, PROFILE  PF WHERE P.PROPERTYID=S.PROPERTYID  AND PF.PROFILEID=S.PROFILEID  AND PF.PROFILEID =" & intProfID

            dapt = New FbDataAdapter(strSql, fbcon)
            dapt.Fill(ds, "Profile")
            gdProfile.DataSource = ds.Tables(0)
            GridViewProp.Columns(0).Visible = False
            GridViewProp.Columns(3).Visible = False
            GridViewProp.Columns(1).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(1).Caption = "Property"
            GridViewProp.Columns(2).Caption = "Value"
            ' The name column gets a tenth of the grid width less 20, so a grid 620 wide gives 60.
            GridViewProp.Columns("PROPERTYNAME").Width = (gdProfile.Width - 20) * 0.1

            GridViewProp.Columns(1).OptionsColumn.AllowFocus = False
            GridViewProp.OptionsCustomization.AllowSort = False
            gdProfile.Refresh()
            dapt.Dispose()

            ' Lets the grid repaint before the lookup data is loaded, and again after.
            Application.DoEvents()
            FillStaticTextData()
            Application.DoEvents()

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Query Check State"

    Private Sub chkreqfield_QueryCheckStateByValue(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.QueryCheckStateByValueEventArgs) Handles chkreqfield.QueryCheckStateByValue

        ' "1" checks, "0" unchecks and any other value shows the indeterminate state.
        Dim val As String = e.Value.ToString
        Select Case val
            Case "1"
                e.CheckState = CheckState.Checked
            Case "0"
                e.CheckState = CheckState.Unchecked
            Case Else
                e.CheckState = CheckState.Indeterminate
        End Select
        e.Handled = True
    End Sub

#End Region

#Region "Grid Custome Row Cell change edit "

    ''' <summary>
    ''' Date rows get a date editor and Numeric rows a spin editor; other rows keep the lookup
    ''' editor that FillStaticTextData sets on the column.
    ''' </summary>
    Private Sub GridViewProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridViewProp.CustomRowCellEdit
        Dim strdatatype As String
        Dim strArr() As String
        Try
            If e.Column.FieldName = "DEFAULTVALUE" Then
                'Get the datatype from the grid
                strdatatype = GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3))
                Select Case strdatatype
                    Case "Date"
                        'if the datatype is date then asign the date time picker
                        dtpTemp = New RepositoryItemDateEdit() : inthandle = e.RowHandle : blnhandle = True
                        e.RepositoryItem = dtpTemp
                    Case "Numeric" : strArr = New String(1) {} : spnNum = New RepositoryItemSpinEdit : e.RepositoryItem = spnNum

                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Form close "

    Private Sub frmAddFileFolder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' Any close that did not finish OK, including the window's close box, counts as a
            ' cancel.
            If blnOkCancel = False Then
                blnCancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Grid cell value changed "

    ''' <summary>
    ''' Trims a freshly picked date and clears any value longer than 150 characters.
    ''' </summary>
    Private Sub GridViewProp_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewProp.CellValueChanged
        Dim strCBVal As String
        Dim arrSplit() As String
        Try
            If blnhandle = True Then
                If IsDBNull(GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE")) Then
                Else
                    strCBVal = GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE")
                    If strCBVal = Nothing Then
                    Else
                        arrSplit = New String(2) {}
                        arrSplit = strCBVal.Split(" ")
                        ' Cleared before SetRowCellValue, so the change event that this write can
                        ' raise skips the date block.
                        blnhandle = False
                        GridViewProp.SetRowCellValue(inthandle, "DEFAULTVALUE", arrSplit(0))
                    End If
                    blnhandle = False
                End If
                blnhandle = False
            End If
            ' Over 150 characters the value is emptied; 150 is also the lookup's MaxLength.
            If CheckPropertyValue(GridViewProp.GetRowCellValue(e.RowHandle, "DEFAULTVALUE").ToString()) Then
                GridViewProp.SetRowCellValue(e.RowHandle, "DEFAULTVALUE", "")
                XtraMessageBox.Show("Character limit exceeded", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Check For valuechecking "

    ''' <summary>
    ''' Returns True for text longer than 150 characters; a Nothing argument throws in ToString, and
    ''' the Catch makes the function return False.
    ''' </summary>
    Public Function CheckPropertyValue(ByVal strVal As String) As Boolean
        Try
            If Not strVal.ToString Is Nothing Then
                If strVal.ToString().Length > 150 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "FileNamge Handling "

    Private Sub txtFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        Select Case Asc(e.KeyChar)
            ' ASCII codes of / \ : ? * < > " and |, so these keys are ignored while typing a name.
            Case 47, 92, 58, 63, 42, 60, 62, 34, 124
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

#End Region

#Region "Fill Static Text Data"

    ''' <summary>
    ''' Creates a new lookup editor on each call and adds it to the grid's repository, loading every
    ''' PROPERTYVALUE row of all properties.
    ''' </summary>
    Private Sub FillStaticTextData()
        Dim dapt As FbDataAdapter
        Try
            lkpProperty = New RepositoryItemLookUpEdit                 'change datatype of control
            gdProfile.RepositoryItems.Add(Me.lkpProperty)

            ' Index 1 is PROPERTYVALUE, so typed text filters by the value and not by PID.
            lkpProperty.AutoSearchColumnIndex = 1            ' Sets the autosearch column index.
            lkpProperty.SearchMode = SearchMode.AutoFilter   'Sets the search mode to take into account a filtering criteria typed in by end-users. 
            lkpProperty.TextEditStyle = TextEditStyles.Standard
            lkpProperty.NullText = ""
            lkpProperty.MaxLength = 150
            lkpProperty.AutoHeight = False
            lkpProperty.ShowFooter = False
            lkpProperty.ShowHeader = False
            lkpProperty.BestFit()

            'assign the datasource
            GridViewProp.Columns("DEFAULTVALUE").ColumnEdit = lkpProperty
            strSql = ""
            strSql = "Select PID,PROPERTYVALUE,PROPERTYID from PROPERTYVALUE"
            ' Removes rows from an earlier profile before the refill so the list holds no
            ' duplicates.
            dsproperty.Clear()
            dapt = New FbDataAdapter(strSql, fbcon)
            dapt.Fill(dsproperty, "Prof")

            lkpProperty.DataSource = dsproperty.Tables("Prof")
            ' Add the first column of the lookup table.
            lkpProperty.Columns.Add(New LookUpColumnInfo(dsproperty.Tables("Prof").Columns(0).ToString))
            ' Add the second column of the lookup table.
            lkpProperty.Columns.Add(New LookUpColumnInfo(dsproperty.Tables("Prof").Columns(1).ToString))
            lkpProperty.Columns.Add(New LookUpColumnInfo(dsproperty.Tables("Prof").Columns(2).ToString))
            ' The cell stores PID and shows PROPERTYVALUE, so the OK loop reads display text for
            ' Text rows.
            lkpProperty.ValueMember = dsproperty.Tables("Prof").Columns(0).ToString
            lkpProperty.DisplayMember = dsproperty.Tables("Prof").Columns(1).ToString
            ' PID becomes the key of the local table, so rows added in ProcessNewValue need PIDs
            ' that differ from existing ones.
            dsproperty.Tables(0).PrimaryKey = New DataColumn() {dsproperty.Tables(0).Columns(0)}

            'Hide certain columns.
            lkpProperty.Columns(dsproperty.Tables("Prof").Columns(0).ToString).Visible = False
            ' PROPERTYID stays hidden in the list but remains available for the filter in
            ' ShownEditor.
            lkpProperty.Columns(dsproperty.Tables("Prof").Columns(2).ToString).Visible = False

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Fill Static Text Data"

    ''' <summary>
    ''' When the value cell opens a lookup, the list is narrowed to values of that row's property
    ''' and the editor is kept in lkpEdit.
    ''' </summary>
    Private Sub GridViewProp_ShownEditor(ByVal sender As Object, ByVal e As EventArgs) Handles GridViewProp.ShownEditor
        Try
            Dim view As GridView = CType(sender, GridView)
            'Check the column
            If view.FocusedColumn.Caption = "Value" Then
                'Get the lookupedit for the "PROPERTYNAME" column
                If TypeOf GridViewProp.ActiveEditor Is LookUpEdit Then
                    Dim strPropId As String
                    Dim strDisplayText, strfilter As String
                    strPropId = GridViewProp.GetFocusedRowCellValue("PROPERTYID") 'Get the selected value of the PRoperty name from the current row

                    strDisplayText = GridViewProp.GetFocusedDisplayText 'Here DefaultValue contains
                    Dim row As DataRow = GridViewProp.GetDataRow(view.FocusedRowHandle)
                    lkpEdit = CType(GridViewProp.ActiveEditor, LookUpEdit)
                    table = CType(lkpEdit.Properties.DataSource, DataTable)
                    Dim vend As Object = lkpEdit.EditValue
                    clone = New DataView(table)
                    ' A row with PROPERTYID 7 gives "[PROPERTYID] =7", so only values stored for
                    ' property 7 are offered.
                    strfilter = "[PROPERTYID] =" + strPropId 'The filter is made for the datasource on function 
                    clone.RowFilter = strfilter
                    If strDisplayText <> "" Then
                        ' The cell's existing text is put back into the editor before its data
                        ' source is replaced.
                        lkpEdit.Text = strDisplayText
                    End If
                    ' Only the open editor gets the filtered view; the repository item keeps the
                    ' full table for the next row.
                    lkpEdit.Properties.DataSource = clone


                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region "Knowledge base procedure for edit the combo "
    Dim clone As DataView
    Public table As DataTable
    ''' <summary>
    ''' Handles text typed into the lookup that matches no listed value, adding it to the local
    ''' table so the edit is accepted.
    ''' </summary>
    Private Sub lkpEdit_ProcessNewValue(ByVal sender As Object, ByVal e As ProcessNewValueEventArgs) Handles lkpEdit.ProcessNewValue
        Try
            'helps to prevent error from being thrown. 
            e.Handled = True

            ' Empty text and rows of type Static take no new values.
            If e.DisplayValue = lkpProperty.NullText OrElse e.DisplayValue = String.Empty Or (GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns(3)) = "Static") Then
                e.DisplayValue = "" : e.Handled = True : Exit Sub
            End If

            'If the value is not present in this Collection than insert the value in lookup table
            Dim row As DataRow
            row = dsproperty.Tables(0).NewRow()
            Dim intCount As Integer
            ' The new PID is the last row's PID + 1, so a last PID of 57 gives 58. This assumes
            ' the last row holds the largest PID. An empty table starts at 1. The database row gets
            ' its own PID from Max_ID when OK is pressed.
            intCount = 1
            If dsproperty.Tables(0).Rows.Count > 0 Then intCount = dsproperty.Tables(0).Rows(dsproperty.Tables(0).Rows.Count - 1)(0) + 1
            row("PID") = intCount
            row("PROPERTYVALUE") = e.DisplayValue
            ' The row's PROPERTYID keeps the new value visible in the filtered view of the open
            ' editor.
            row("PROPERTYID") = GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns(0))
            ' Only the local table changes here; OK writes the value to PROPERTYVALUE, and only
            ' for rows of type Text.
            dsproperty.Tables(0).Rows.Add(row)
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
