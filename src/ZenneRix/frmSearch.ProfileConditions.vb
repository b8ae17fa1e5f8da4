' Drives the profile-based part of a search form. Choosing a profile loads its properties into an
' editable grid, where each row's data type decides which operators the Condition cell offers and
' which stored values the Value cell offers. Rows that have both a condition and a value can be
' copied into a second grid of search conditions, at most once per property, and removed again.
' The date and size check boxes toggle their option groups, and unticking one keeps the result
' button enabled only while some other criterion is set. FillSearch gathers all settings into one
' row of dtSS keyed by the open tab page, replacing that tab's earlier row.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Columns
Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds a fresh editor for each cell. Columns(3) holds the row's DATATYPE and Columns(0) its
    ''' PROPERTYID, in the column layout that FillPropfile loads.
    ''' </summary>
    Private Sub GridViewProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridViewProp.CustomRowCellEdit
        Try
            Dim mCmd As FbCommand
            Dim mReader As FbDataReader
            ' For the Value cell, each of the four recognised types gets the same read-only list
            ' of distinct values already stored for this property in FILEPROFILE, so the user
            ' picks a value rather than typing one. A type outside the four leaves the grid's
            ' default editor.
            If e.Column.FieldName = "DEFAULTVALUE" Then
                If GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Date" Then
                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    mCmd = New FbCommand("Select DISTINCT(PROPERTYVALUE) from FILEPROFILE where PROPERTYID = @PROPERTYID", fbcon)
                    mCmd.Parameters.Add("@PROPERTYID", GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)))
                    mReader = mCmd.ExecuteReader
                    While mReader.Read
                        cmbTemp.Items.Add(mReader.Item("PROPERTYVALUE"))
                    End While
                    e.RepositoryItem = cmbTemp
                    mReader.Close()
                    mCmd.Dispose()
                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Numeric" Then

                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    mCmd = New FbCommand("Select DISTINCT(PROPERTYVALUE) from FILEPROFILE where PROPERTYID = @PROPERTYID", fbcon)
                    mCmd.Parameters.Add("@PROPERTYID", GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)))
                    mReader = mCmd.ExecuteReader
                    While mReader.Read
                        cmbTemp.Items.Add(mReader.Item("PROPERTYVALUE"))
                    End While

                    e.RepositoryItem = cmbTemp
                    ' Only the Numeric branch sets this, and the setting applies to the whole
                    ' Condition column (index 4), not just to this row.
                    GridViewProp.Columns(4).OptionsColumn.AllowEdit = True
                    mReader.Close()
                    mCmd.Dispose()
                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Static" Then
                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    mCmd = New FbCommand("Select DISTINCT(PROPERTYVALUE) from FILEPROFILE where PROPERTYID = @PROPERTYID", fbcon)
                    mCmd.Parameters.Add("@PROPERTYID", GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)))
                    mReader = mCmd.ExecuteReader
                    While mReader.Read
                        cmbTemp.Items.Add(mReader.Item("PROPERTYVALUE"))
                    End While
                    e.RepositoryItem = cmbTemp
                    mReader.Close()
                    mCmd.Dispose()
                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Text" Then

                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    mCmd = New FbCommand("Select DISTINCT(PROPERTYVALUE) from FILEPROFILE where PROPERTYID = @PROPERTYID", fbcon)
                    mCmd.Parameters.Add("@PROPERTYID", GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)))
                    mReader = mCmd.ExecuteReader
                    While mReader.Read
                        cmbTemp.Items.Add(mReader.Item("PROPERTYVALUE"))
                    End While
                    e.RepositoryItem = cmbTemp
                    mReader.Close()
                    mCmd.Dispose()

                End If
            ElseIf e.Column.FieldName = "Condition" Then
                ' Date and Numeric rows may compare by order or by inequality. For example, a
                ' Numeric property can be matched with > against a chosen value.
                If GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Date" Or GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Numeric" Then
                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    cmbTemp.Items.Add("=")
                    cmbTemp.Items.Add(">")
                    cmbTemp.Items.Add("<")
                    cmbTemp.Items.Add("<>")
                    e.RepositoryItem = cmbTemp

                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Static" Or GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Text" Then

                    ' Static and Text rows can only match exactly. The single operator "Is" is
                    ' also written into the cell, which lets the null check in
                    ' btnAddCondition_Click pass without the user opening the list.
                    cmbTemp = New RepositoryItemComboBox
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    cmbTemp.Items.Add("Is")
                    cmbTemp.TextEditStyle = TextEditStyles.DisableTextEditor
                    e.RepositoryItem = cmbTemp
                    GridViewProp.SetRowCellValue(e.RowHandle, GridViewProp.Columns(4), "Is")
                End If

            End If
        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are swallowed, and the
            ' cell keeps whatever editor was assigned before the failure.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Ticking the box turns date filtering on, with "Created Date" and the first option
    ''' preselected, and disables the day count. Unticking clears both option groups.
    ''' </summary>
    Private Sub cbkDate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbkDate.CheckedChanged
        If cbkDate.Checked Then
            gbxDate.Enabled = True
            rbtnDate.SelectedIndex = 0
            blnDate = True
            cmbDate.Text = "Created Date"
            btnResult.Enabled = True
            spnDays.Enabled = False
        Else
            rbtnDate.SelectedIndex = -1
            rbtnDays.SelectedIndex = -1
            gbxDate.Enabled = False
            cmbDate.Text = ""
            blnDate = False
            ' btnResult stays usable only if owner, check-out, size or non-blank search text still
            ' supplies a criterion.
            If cmbOwner.Text <> "" Or cmbCheckOut.Text <> "" Or cbkSize.Checked Or tbxSearchText.Text.Trim <> "" Then
                btnResult.Enabled = True
            Else
                btnResult.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the date box: ticking sets the mode to "At least", and unticking
    ''' keeps btnResult enabled only if owner, check-out, date or search text remains.
    ''' </summary>
    Private Sub cbkSize_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbkSize.CheckedChanged
        Try
            If cbkSize.Checked Then
                gbkSize.Enabled = True
                blnSize = True
                cmbSize.Text = "At least"
                btnResult.Enabled = True
            Else
                gbkSize.Enabled = False
                cmbSize.Text = ""
                blnSize = False
                If cmbOwner.Text <> "" Or cmbCheckOut.Text <> "" Or cbkDate.Checked Or tbxSearchText.Text.Trim <> "" Then
                    btnResult.Enabled = True
                Else
                    btnResult.Enabled = False
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try


    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try
            ' The selected item is a DataItem whose GetData value is converted to the profile id.
            ' A non-numeric value makes CInt throw, and the handler below catches it.
            FillPropfile(CInt(CType(cmbProfile.SelectedItem, DataItem).GetData()))
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both grids for one profile. The query returns PROPERTYID, PROPERTYNAME,
    ''' DEFAULTVALUE and DATATYPE, and an unbound Condition column is appended, giving GridViewProp
    ''' indices 0 to 4, which the other handlers rely on.
    ''' </summary>
    Sub FillPropfile(ByVal intProfID As Integer)
        Try
            dsTemp = New DataSet
            intProfileID = intProfID
            ' The id is an Integer, so the concatenated text can only be a number.
            Dim StrSql As String = "select P.PROPERTYID,P.PROPERTYNAME,S.DEFAULTVALUE,P.DATATYPE  FROM PROPERTIES P, PROFILEPROPERTIES S, PROFILE  PF WHERE P.PROPERTYID=S.PROPERTYID  AND PF.PROFILEID=S.PROFILEID  AND PF.PROFILEID =" & intProfID
            Dim dataAdapter As FbDataAdapter = New FbDataAdapter(StrSql, fbcon)
            Dim clmTemp As DataColumn = New DataColumn
            clmTemp.DataType = System.Type.GetType("System.String")
            clmTemp.ColumnName = "Condition"
            ' The same result is loaded twice. One copy goes into a new dsTemp that backs the
            ' editable grid. The other goes into dsSearch's Profile table, which is cleared first
            ' so rows from the previous profile don't accumulate.
            dataAdapter.Fill(dsTemp, "Profile")
            If dsSearch.Tables.Contains("Table1") Then dsSearch.Tables.Remove("Table1")
            If dsSearch.Tables.Contains("Profile") Then dsSearch.Tables("Profile").Clear()
            dataAdapter.Fill(dsSearch, "Profile")
            ' Condition is added only to dsTemp's copy and only after Fill, so dsSearch's Profile
            ' table keeps four columns.
            dsTemp.Tables("Profile").Columns.Add(clmTemp)
            Me.gdProfile.DataSource = dsTemp.Tables(0)
            ' Id and type stay hidden. The visible order is Property, Condition, Value, and the
            ' property name and type are locked against editing.
            GridViewProp.Columns(0).VisibleIndex = -1
            GridViewProp.Columns(3).VisibleIndex = -1
            GridViewProp.Columns(1).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(3).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(1).VisibleIndex = 0
            GridViewProp.Columns(2).VisibleIndex = 2
            GridViewProp.Columns(3).VisibleIndex = -1
            GridViewProp.Columns(4).VisibleIndex = 1
            GridViewProp.Columns(1).Caption = "Property"
            GridViewProp.Columns(1).Width = 200
            GridViewProp.Columns(2).Caption = "Value"
            GridViewProp.Columns(2).Width = 400
            GridViewProp.Columns(3).Caption = "Type"
            GridViewProp.Columns(3).Width = 500
            ' A new empty condition table replaces the one removed above, so switching profiles
            ' discards conditions already added. Its column order is id, name, condition, value.
            Dim dtSearch As DataTable = New DataTable
            col1 = New System.Data.DataColumn("Property Name", System.Type.GetType("System.String"))
            col2 = New System.Data.DataColumn("Condition", System.Type.GetType("System.String"))
            col3 = New System.Data.DataColumn("Default Value", System.Type.GetType("System.String"))
            col4 = New System.Data.DataColumn("Property ID", System.Type.GetType("System.String"))
            dtSearch.Columns.Add(col4)
            dtSearch.Columns.Add(col1)
            dtSearch.Columns.Add(col2)
            dtSearch.Columns.Add(col3)
            ' An unnamed table gets a default name such as "Table1" when added. Each call removes
            ' the previous such table first.
            dsSearch.Tables.Add(dtSearch)
            ' The search grid is rebound only if it was bound before. On first load it stays
            ' unbound until AddSearchProp binds it.
            If gdSearch.DataSource IsNot Nothing Then gdSearch.DataSource = dtSearch
            gdProfile.Refresh()
            dataAdapter.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Returns True if any data row in the view matches the given row on its first two fields; for
    ''' these two grids, those fields are property id and property name. For example, if the search
    ''' grid holds id 7 / Author, checking Author (id 7) again returns True. An empty view gives
    ''' False, and after a caught error the Function's default False is returned.
    ''' </summary>
    Private Function FindRowHandleByDataRow(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal row As DataRow) As Boolean
        Try
            For i As Integer = 0 To view.DataRowCount - 1
                If row(0) = view.GetDataRow(i)(0) And row(1) = view.GetDataRow(i)(1) Then Return True
            Next
            Return False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try

    End Function

    Private Sub btnAddCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddCondition.Click
        Try
            ' A row is added only when a condition was chosen and the value isn't empty. For
            ' Static and Text rows, the cell-editor handler pre-fills the condition with "Is".
            If IsDBNull(Me.GridViewProp.GetDataRow(Me.GridViewProp.FocusedRowHandle).Item("Condition")) Or _
               Me.GridViewProp.GetDataRow(Me.GridViewProp.FocusedRowHandle).Item("DEFAULTVALUE") = "" Then Exit Sub

            ' Duplicates are skipped silently: a property already present in the search grid isn't
            ' added a second time.
            If Not FindRowHandleByDataRow(GridViewSearch, GridViewProp.GetDataRow(Me.GridViewProp.FocusedRowHandle)) Then
                AddSearchProp()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies the focused profile row into the condition table that FillPropfile creates.
    ''' FillPropfile must have run first; otherwise "Table1" is missing and the error handler fires.
    ''' </summary>
    Private Sub AddSearchProp()
        Try
            Dim drowRow As DataRow
            drowRow = dsSearch.Tables("Table1").NewRow
            ' Values are stored by position in this order: id, name, condition, value. The
            ' column order set in FillPropfile matches this order.
            drowRow(0) = GridViewProp.GetRowCellValue(Me.GridViewProp.FocusedRowHandle, GridViewProp.Columns(0))
            drowRow(1) = Me.GridViewProp.GetRowCellValue(Me.GridViewProp.FocusedRowHandle, Me.GridViewProp.Columns(1))
            drowRow(2) = Me.GridViewProp.GetRowCellValue(Me.GridViewProp.FocusedRowHandle, Me.GridViewProp.Columns(4))
            drowRow(3) = Me.GridViewProp.GetRowCellValue(Me.GridViewProp.FocusedRowHandle, Me.GridViewProp.Columns(2))
            ' The row was created from "Table1" but is added through index 1. These must be the
            ' same table, which holds while dsSearch contains only Profile followed by the
            ' condition table.
            dsSearch.Tables(1).Rows.Add(drowRow)
            ' This binding is what first connects the search grid, and FillPropfile's rebind check
            ' depends on it.
            gdSearch.DataSource = dsSearch.Tables(1)
            GridViewSearch.Columns(0).Visible = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Delete on a row still in the Added state, as rows from AddSearchProp are unless changes were
    ''' accepted, removes it from the table outright instead of marking it deleted.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Try
            ' The focused grid row is resolved to its data row, so sorting or filtering does not
            ' change which condition is removed.
            GridViewSearch.GetDataRow(GridViewSearch.FocusedRowHandle).Delete()
            gdSearch.Refresh()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Saves the current search settings as one row of dtSS, identified by the selected tab page's
    ''' name, so each tab keeps a single saved search.
    ''' </summary>
    Private Sub FillSearch()
        Try
            Dim col(17) As DataColumn
            col(0) = New DataColumn("CONDFLG", System.Type.GetType("System.String"))
            col(1) = New DataColumn("SFNAME", System.Type.GetType("System.String"))
            col(2) = New DataColumn("SDESC", System.Type.GetType("System.String"))
            col(3) = New DataColumn("SCONT", System.Type.GetType("System.String"))
            col(4) = New DataColumn("SVERSION", System.Type.GetType("System.String"))
            col(5) = New DataColumn("SPATH", System.Type.GetType("System.String"))
            col(6) = New DataColumn("FILECREATED", System.Type.GetType("System.String"))
            col(7) = New DataColumn("CHECKEDBY", System.Type.GetType("System.String"))
            col(8) = New DataColumn("FROM_DT", System.Type.GetType("System.DateTime"))
            col(9) = New DataColumn("THROUGH_DT", System.Type.GetType("System.DateTime"))
            col(10) = New DataColumn("FILEMODE", System.Type.GetType("System.String"))
            col(11) = New DataColumn("DAYS", System.Type.GetType("System.Int64"))
            col(12) = New DataColumn("SIZEMODE", System.Type.GetType("System.String"))
            col(13) = New DataColumn("SIZE", System.Type.GetType("System.String"))
            col(14) = New DataColumn("ADVSEARCH", System.Type.GetType("System.String"))
            col(15) = New DataColumn("STEXT", System.Type.GetType("System.String"))
            col(16) = New DataColumn("VERSION", System.Type.GetType("System.String"))
            col(17) = New DataColumn("SearchIdx", System.Type.GetType("System.String"))

            ' The 18-column schema is created on the first call only. Later calls instead drop
            ' this tab's earlier row before a new one is added, and Exit For stops after the first
            ' match.
            If dtSS.Columns.Count <= 0 Then
                dtSS.Columns.AddRange(col)
            Else
                Dim iCount As Short
                For iCount = 0 To dtSS.Rows.Count - 1
                    If dtSS.Rows(iCount)("SearchIdx") = objMain.tabcMain.SelectedTabPage.Name Then
                        dtSS.Rows(iCount).Delete()
                        Exit For
                    End If
                Next
            End If
            ' Check boxes are stored as "1" or "0" text. Radio groups store their SelectedIndex,
            ' which is -1 when nothing is selected.
            objMain.RowSearch = dtSS.NewRow
            objMain.RowSearch("CONDFLG") = rbtnOpt.SelectedIndex
            If cbkFileName.Checked Then
                objMain.RowSearch("SFNAME") = "1"
            Else
                objMain.RowSearch("SFNAME") = "0"
            End If
            If cbkDescription.Checked Then
                objMain.RowSearch("SDESC") = "1"
            Else
                objMain.RowSearch("SDESC") = "0"
            End If
            If cbkContent.Checked Then
                objMain.RowSearch("SCONT") = "1"
            Else
                objMain.RowSearch("SCONT") = "0"
            End If
            If cbkVersionNote.Checked Then
                objMain.RowSearch("SVERSION") = "1"
            Else
                objMain.RowSearch("SVERSION") = "0"
            End If
            If strSearchPath = Nothing Or strSearchPath = "" Then
                strSearchPath = ""
            End If
            objMain.RowSearch("SPATH") = strFolPath
            ' An empty date picker leaves FROM_DT or THROUGH_DT as DBNull; otherwise the DateTime
            ' column converts the picker text.
            If dtpFrom.Text <> "" Then
                objMain.RowSearch("FROM_DT") = dtpFrom.Text
            End If
            If dtpThrough.Text <> "" Then
                objMain.RowSearch("THROUGH_DT") = dtpThrough.Text
            End If
            objMain.RowSearch("FILEMODE") = cmbDate.Text.Trim
            ' DAYS is an Int64 column, so the spin value is converted on assignment, while SIZE is
            ' kept as text.
            objMain.RowSearch("DAYS") = spnDays.Value
            objMain.RowSearch("SIZEMODE") = cmbSize.Text.Trim
            objMain.RowSearch("SIZE") = spnSize.Value
            objMain.RowSearch("STEXT") = tbxSearchText.Text.Trim
            objMain.RowSearch("VERSION") = rbtnVersion.SelectedIndex
            objMain.RowSearch("SearchIdx") = objMain.tabcMain.SelectedTabPage.Name
            ' FillProfTable runs only for an advanced search, after the row's other fields are
            ' set.
            If blnAdvSearch = True Then
                objMain.RowSearch("ADVSEARCH") = "1"
                FillProfTable()
            Else
                objMain.RowSearch("ADVSEARCH") = "0"
            End If
            objMain.RowSearch("STEXT") = tbxSearchText.Text.Trim
            ' The row joins dtSS only here, once every field is filled. An exception before this
            ' point leaves the tab with no saved row if its old one was deleted above.
            dtSS.Rows.Add(objMain.RowSearch)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try

    End Sub

End Class
