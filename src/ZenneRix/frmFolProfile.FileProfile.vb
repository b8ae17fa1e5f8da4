' Shows and edits the profile assigned to one file. GetProfile fills the cmbProfile list from the
' Profile table. It then picks the profile named by the file's saved fileprofile rows, or else the
' default profile of the file's parent folder. FillProfile loads that profile's properties into
' the gdProfile grid. When blnedit is True, it lays the file's saved values over the defaults.
' Check editors map "1"/"0" to check states, and the lkuptemp lookup filters its rows on the key
' just typed. The shared fields intpfid, blnedit, strTag and strOrgProfile carry state between
' these handlers.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

#End Region
    Private Sub GetProfile()
        Try
            Dim sqlcmd As FbCommand
            Dim sqldr, dr As FbDataReader
            Dim i As Integer
            Dim flg As Integer
            Dim flgndef As Integer
            Dim docid As Object
            Dim pflname As String
            docid = strpath.Substring(strpath.LastIndexOf("\") - 10, 10)
            ' The list query is built here for tags starting with "FL", and strTag is also used
            ' below as the fileid key.
            If strTag.StartsWith("FL") Then
                sqlcmd = New FbCommand("Select Profileid,Profilename from Profile", fbcon)
            End If
            sqldr = sqlcmd.ExecuteReader
            cmbProfile.Properties.Items.Clear()
            While sqldr.Read
                ' Each item pairs the display name with the profile id as text, which later
                ' lookups read back through GetData.
                cmbProfile.Properties.Items.Add(New DataItem(CStr(sqldr("PROFILENAME")), CStr(sqldr("PROFILEID")), Nothing))
            End While
            sqlcmd.Dispose()
            sqldr.Close()
            ' Stored values for this file tell whether it already has a profile of its own.
            sqlcmd = New FbCommand("Select fileid,profileid,propertyid,propertyvalue from fileprofile where fileid=@fileid", fbcon)
            sqlcmd.Parameters.Add(New FbParameter("@fileid", strTag))
            sqldr = sqlcmd.ExecuteReader
            ' FillProfile runs once per stored row, and intpfid ends holding the profileid of the
            ' last row read. The counter records that at least one row existed.
            While sqldr.Read
                intpfid = CInt(sqldr(1))
                FillProfile(CInt(sqldr(1)))
                flgndef = flgndef + 1
            End While
            If flgndef > 0 Then
                sqlcmd.Dispose()
                sqldr.Close()
                ' The file's own profile is searched for in the list by comparing each item's
                ' GetData value, as a number, with intpfid.
                For i = 0 To cmbProfile.Properties.Items.Count - 1
                    If CDbl(DirectCast(cmbProfile.Properties.Items(i), DataItem).GetData) = intpfid Then
                        cmbProfile.SelectedIndex = i
                        flg = 1
                        Exit For
                    End If
                Next
                ' If the profile is not in the loaded list, its name is fetched on its own and
                ' appended as a new last item, which is then selected.
                If flg = 0 Then
                    sqlcmd = New FbCommand("select profilename from profile where profileid='" & CStr(intpfid) & "'", fbcon)
                    pflname = sqlcmd.ExecuteScalar
                    cmbProfile.Properties.Items.Add(New DataItem(pflname, CStr(intpfid), Nothing))
                    cmbProfile.SelectedIndex = cmbProfile.Properties.Items.Count - 1
                    sqlcmd.Dispose()
                End If
            Else
                sqlcmd.Dispose()
                sqldr.Close()
                ' With no stored values, the profile comes from the parent folder's entry flagged
                ' DEFAULTPROFILE = '1'.
                sqlcmd = New FbCommand("select PF.profileid,PF.profilename from PROFILE PF, FOLDERPROFILE FP  where (PF.profileid = FP.PROFILEID) AND (FP.FOLDERID =@folderid) AND  (FP.DEFAULTPROFILE='1')", fbcon)
                ' The folder id is the first 10 characters of strParentpath.
                sqlcmd.Parameters.Add(New FbParameter("@folderid", strParentpath.Substring(0, 10)))
                sqldr = sqlcmd.ExecuteReader
                ' If several default rows match, the last one read wins. If none match, intpfid
                ' keeps its earlier value.
                While sqldr.Read
                    intpfid = CInt(sqldr(0))
                End While
                For i = 0 To cmbProfile.Properties.Items.Count - 1
                    If CDbl(DirectCast(cmbProfile.Properties.Items(i), DataItem).GetData) = intpfid Then
                        cmbProfile.SelectedIndex = i
                        Exit For
                    End If
                Next
                ' blnedit is cleared so FillProfile shows only the profile defaults, without the
                ' file's saved values.
                blnedit = False
                ' The grid is filled only when the search above selected an item, so the combo now
                ' shows a name.
                If cmbProfile.Text <> "" Then
                    FillProfile(intpfid)
                End If
                sqlcmd.Dispose()
                sqldr.Close()
            End If
            ' strOrgProfile keeps the profile name shown once loading ends.
            If cmbProfile.Text IsNot Nothing Then
                strOrgProfile = cmbProfile.Text
            Else
                strOrgProfile = ""
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
    Private Sub FillProfile(ByVal intProfID As Integer)
        Try
            Dim propds As New DataSet
            Dim strprofsql As String
            Dim propadp As FbDataAdapter
            Dim propcmd As FbCommand
            Dim filpropdr As FbDataReader
            Dim i As Integer
            ' The select list order matters: the code below hides columns 0 (PROPERTYID) and 3
            ' (DATATYPE) and locks column 1 (PROPERTYNAME) by index.
            strprofsql = "select P.PROPERTYID,P.PROPERTYNAME,S.DEFAULTVALUE,P.DATATYPE  FROM PROPERTIES P, PROFILEPROPERTIES S, PROFILE  PF " & _
                    "WHERE P.PROPERTYID=S.PROPERTYID  AND PF.PROFILEID=S.PROFILEID  AND PF.PROFILEID =" & intProfID
            propadp = New FbDataAdapter(strprofsql, fbcon)
            propadp.Fill(propds, "Profile")
            gdProfile.DataSource = propds.Tables(0)
            GridViewProp.Columns(0).Visible = False
            GridViewProp.Columns(3).Visible = False
            GridViewProp.Columns("PROPERTYNAME").Caption = "Property"
            GridViewProp.Columns("DEFAULTVALUE").Caption = "Value"
            ' The name column takes 40% of the grid width less 22. For example, a grid 522 wide
            ' gives (522 - 22) * 0.4 = 200.
            GridViewProp.Columns("PROPERTYNAME").Width = (gdProfile.Width - 22) * 0.4
            GridViewProp.Columns(1).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(1).OptionsColumn.AllowFocus = False
            GridViewProp.OptionsCustomization.AllowFilter = False
            GridViewProp.OptionsCustomization.AllowSort = False
            GridViewProp.Columns(1).OptionsColumn.AllowSize = True
            GridViewProp.Columns(3).OptionsColumn.AllowSize = False

            ' In edit mode, each saved fileprofile row overwrites the Value cell of every grid row
            ' with the same PROPERTYID. This is a nested scan of rows by saved values.
            If blnedit = True Then
                propcmd = New FbCommand("Select fileid,profileid,propertyid,propertyvalue from fileprofile where fileid=@fileid", fbcon)
                propcmd.Parameters.Add(New FbParameter("@fileid", strTag))
                filpropdr = propcmd.ExecuteReader
                While filpropdr.Read
                    For i = 0 To GridViewProp.RowCount - 1
                        If filpropdr(2) = GridViewProp.GetRowCellValue(i, "PROPERTYID") Then
                            ' Appending "" forces string concatenation, so the cell always
                            ' receives a String.
                            GridViewProp.SetRowCellValue(i, "DEFAULTVALUE", filpropdr("propertyvalue") & "")
                        End If
                    Next
                End While
                filpropdr.Close()
                propcmd.Dispose()
            End If
            GridViewProp.OptionsCustomization.AllowSort = False
            gdProfile.Refresh()
            propadp.Dispose()
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
    Private Sub chkreqfield_QueryCheckStateByValue(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.QueryCheckStateByValueEventArgs) Handles chkreqfield.QueryCheckStateByValue
        Try
            ' Any stored value other than "1" or "0" shows as indeterminate. Setting Handled makes
            ' the editor use this mapping instead of its own.
            Select Case e.Value.ToString()
                Case "1"
                    e.CheckState = CheckState.Checked
                Case "0"
                    e.CheckState = CheckState.Unchecked
                Case Else
                    e.CheckState = CheckState.Indeterminate
            End Select
            e.Handled = True
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    Private Sub lkuptemp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lkuptemp.KeyPress
        Try
            If e.KeyChar = "" Then
                lkuptemp.ImmediatePopup = False
                Exit Sub
            End If
            ' Only the single key just typed is used, so the filter keeps rows whose propertyvalue
            ' starts with that character. For example, typing A gives "propertyvalue like 'A%'".
            ds.Tables(0).DefaultView.RowFilter = "propertyvalue like '" & EscapeLikeChar(e.KeyChar) & "%'"
            lkuptemp.DataSource = ds.Tables(0).DefaultView
            lkuptemp.ImmediatePopup = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Makes one character literal inside a DataView RowFilter LIKE pattern. A quote is doubled,
    ''' and the wildcard or bracket characters are wrapped in brackets. For example, % becomes [%],
    ''' giving the pattern '[%]%'.
    ''' </summary>
    Private Function EscapeLikeChar(ByVal c As Char) As String
        Select Case c
            Case "'"c
                Return "''"
            Case "["c, "]"c, "*"c, "%"c
                Return "[" & c & "]"
            Case Else
                Return CStr(c)
        End Select
    End Function

    Private Sub cmbProfile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.Leave
        Try
            ' Leaving the combo moves focus in the grid to the Value column.
            GridViewProp.FocusedColumn = GridViewProp.Columns("DEFAULTVALUE")
            GridViewProp.FocusedRowHandle = -99999
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try
            ' A new choice records its id in intpfid and reloads the grid. It also enables Apply
            ' and clears the items of cmbtemp3.
            intpfid = DirectCast(cmbProfile.SelectedItem, DataItem).GetData
            FillProfile(CType(DirectCast(cmbProfile.SelectedItem, DataItem).GetData, Integer))
            btnApply.Enabled = True
            GridViewProp.FocusedRowHandle = -99999
            cmbtemp3.Properties.Items.Clear()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub deffield_QueryCheckStateByValue(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.QueryCheckStateByValueEventArgs) Handles deffield.QueryCheckStateByValue
        ' Same "1"/"0"/other mapping as chkreqfield, but with no Try block, so a Nothing value
        ' raises an exception here.
        Select Case e.Value.ToString()
            Case "1"
                e.CheckState = CheckState.Checked
            Case "0"
                e.CheckState = CheckState.Unchecked
            Case Else
                e.CheckState = CheckState.Indeterminate
        End Select

        e.Handled = True
    End Sub
End Class
