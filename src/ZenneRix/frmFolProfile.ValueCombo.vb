' Overlays a floating combo box on the DEFAULTVALUE cell of the properties grid for rows whose
' DATATYPE is Text, so the user can pick a value instead of typing. When the focused row changes,
' the combo is filled from two Firebird queries: the property's listed values, then any distinct
' defaults already saved in profiles. It is sized and placed over the cell using the grid's
' internal layout information. Its value is written back to the cell when it loses focus. It is
' hidden when the grid scrolls, because its fixed position would no longer match the cell.
Imports FirebirdSql.Data.Firebird

Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Reads the grid view's non-public fViewInfo field through reflection to get cell bounds; any
    ''' failure, such as the field not being found, is caught and Nothing is returned.
    ''' </summary>
    Public Function GetGridViewInfo(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Try
            Dim fi As System.Reflection.FieldInfo = GetType(DevExpress.XtraGrid.Views.Grid.GridView).GetField("fViewInfo", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Return DirectCast(fi.GetValue(view), DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        ' Reached only after an exception, so callers get Nothing instead of a layout object.
        Return Nothing
    End Function

    Private Sub GridViewProp_CellValueChanging(ByVal sender As Object, _
                ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewProp.CellValueChanging
        Try
            ' Any edit in the grid enables Apply and sets bolProfile, marking the profile as
            ' having unsaved changes.
            btnApply.Enabled = True
            bolProfile = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the value picker each time focus moves in the grid.
    ''' </summary>
    Private Sub GridViewProp_FocusedRowChanged(ByVal sender As Object, _
                ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridViewProp.FocusedRowChanged
        Dim strSQL, strProperty As String
        Dim dtsProPro As DataSet = Nothing
        Dim dtadProPro As FbDataAdapter = Nothing
        Dim fcomProPro As FbCommand = Nothing
        Dim dtadProvalDef As FbDataAdapter = Nothing
        Dim dtsProvalDef As DataSet = Nothing
        Dim fcomProvalDef As FbCommand = Nothing

        Dim i, j As Integer

        Try
            ' With no columns, the named column lookups below would have nothing to match, so the
            ' handler stops here.
            If GridViewProp.Columns.Count = 0 Then
                Exit Sub
            End If
            ' The picker appears only when the DEFAULTVALUE column is focused and the row's
            ' DATATYPE is exactly "Text"; every other case hides it in the Else branch.
            If (GridViewProp.FocusedColumn Is GridViewProp.Columns.Item("DEFAULTVALUE")) AndAlso Convert.ToString(GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns.Item("DATATYPE"))) = "Text" Then

                strProperty = CStr(GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns.Item("PROPERTYNAME")))
                cmbtemp3.Properties.Items.Clear()
                strSQL = "select  pid,propertyvalue from propertyvalue where propertyid= (select propertyid from properties where propertyname=@propertyname)"
                fcomProPro = New FbCommand(strSQL, fbcon)
                fcomProPro.Parameters.Add("@propertyname", If(strProperty, ""))
                dtadProPro = New FbDataAdapter(fcomProPro)
                dtsProPro = New DataSet("ProValue")
                dtadProPro.Fill(dtsProPro, "ProValue")
                ' Column 1 of each row is propertyvalue; pid is selected but not added to the
                ' list.
                For i = 0 To dtsProPro.Tables(0).Rows.Count - 1
                    cmbtemp3.Properties.Items.Add(dtsProPro.Tables(0).Rows(i).Item(1))
                Next i
                ' Second source: default values already stored in profiles for the same property,
                ' ordered by value.
                strSQL = "select propertyid, defaultvalue from profileproperties where propertyid= (select propertyid from properties where propertyname=@propertyname)order by defaultvalue"
                fcomProvalDef = New FbCommand(strSQL, fbcon)
                fcomProvalDef.Parameters.Add("@propertyname", If(strProperty, ""))
                dtadProvalDef = New FbDataAdapter(fcomProvalDef)
                dtsProvalDef = New DataSet("ProValueDef")
                dtadProvalDef.Fill(dtsProvalDef, "ProValueDef")
                ' Merges profile defaults into the list without duplicates, e.g. listed values
                ' Red, Blue plus defaults Blue, Green give Red, Blue, Green.
                For j = 0 To dtsProvalDef.Tables("ProValueDef").Rows.Count - 1
                    If dtsProvalDef.Tables("ProValueDef").Rows(j).Item(1) Is System.DBNull.Value Or dtsProvalDef.Tables("ProValueDef").Rows(j).Item(1).ToString = "" Then Continue For
                    ' ChkExists compares text against the items already added, so an item from the
                    ' first query is never added again.
                    If Not ChkExists(dtsProvalDef.Tables("ProValueDef").Rows(j).Item(1).ToString) Then
                        cmbtemp3.Properties.Items.Add(dtsProvalDef.Tables("ProValueDef").Rows(j).Item(1))
                    End If
                Next
                ' Preselects the cell's current value so leaving the combo unchanged writes the
                ' same value back.
                cmbtemp3.EditValue = GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns.Item("DEFAULTVALUE")).ToString
                cmbtemp3.Width = GridViewProp.Columns.Item("DEFAULTVALUE").VisibleWidth
                Dim vi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
                vi = GetGridViewInfo(GridViewProp)
                Dim r As Rectangle
                ' The bounds of the cell at column index 2 of the focused row give the overlay
                ' position.
                r = vi.GetGridCellInfo(GridViewProp.FocusedRowHandle, 2).Bounds
                ' Cell bounds are relative to the grid control; adding gdProfile's location gives
                ' the position in its parent. For example, a cell at (120,40) in a grid at (10,50)
                ' puts the combo at (130,90).
                cmbtemp3.Location = New Point(r.X + gdProfile.Location.X, r.Y + gdProfile.Location.Y)
                cmbtemp3.Visible = True

                ' Focusing the combo means its Leave event fires later, which commits the chosen
                ' value.
                cmbtemp3.Focus()
            Else
                cmbtemp3.Visible = False

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' All adapters, commands and data sets are disposed whether the queries ran, failed or
            ' were skipped.
            If dtadProPro IsNot Nothing Then dtadProPro.Dispose()
            If dtadProvalDef IsNot Nothing Then dtadProvalDef.Dispose()
            If fcomProPro IsNot Nothing Then fcomProPro.Dispose()
            If fcomProvalDef IsNot Nothing Then fcomProvalDef.Dispose()
            If dtsProPro IsNot Nothing Then dtsProPro.Dispose()
            If dtsProvalDef IsNot Nothing Then dtsProvalDef.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Returns True when the text matches an item already in the combo; with no match, or on an
    ''' exception, it returns the default False.
    ''' </summary>
    Private Function ChkExists(ByVal rditem As String) As Boolean
        Dim bExists As Boolean
        Dim i As Integer
        Try

            'default value for boolexists
            'flag not set
            bExists = False
            'make a check
            For i = 0 To cmbtemp3.Properties.Items.Count - 1
                ' Matching is an exact, case-sensitive comparison of string forms.
                If rditem = cmbtemp3.Properties.Items(i).ToString Then
                    bExists = True
                    ChkExists = bExists
                    Exit Function
                End If
            Next

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    Private Sub GridViewProp_ColumnWidthChanged(ByVal sender As Object, _
                ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles GridViewProp.ColumnWidthChanged
        Try
            Dim r As Rectangle
            ' Only a visible overlay is resized and moved, so it follows the DEFAULTVALUE column
            ' when columns are resized.
            If cmbtemp3.Visible Then
                cmbtemp3.Width = GridViewProp.Columns.Item("DEFAULTVALUE").VisibleWidth
                Dim vi As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
                vi = GetGridViewInfo(GridViewProp)
                r = vi.GetGridCellInfo(GridViewProp.FocusedRowHandle, 2).Bounds
                cmbtemp3.Location = New Point(r.X + gdProfile.Location.X, r.Y + gdProfile.Location.Y)
                cmbtemp3.Focus()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Commits the combo's value to the focused row's DEFAULTVALUE cell; this also raises
    ''' CellValueChanging, which enables Apply.
    ''' </summary>
    Private Sub cmbtemp3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbtemp3.Leave
        Try
            GridViewProp.SetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns.Item("DEFAULTVALUE"), cmbtemp3.EditValue)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Scrolling moves the cells but not the overlay, so it is hidden instead of left over the
    ''' wrong row.
    ''' </summary>
    Private Sub GridViewProp_TopRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridViewProp.TopRowChanged
        Try
            cmbtemp3.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The mouse wheel hides the overlay for the same reason as scrolling.
    ''' </summary>
    Private Sub GridViewProp_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridViewProp.MouseWheel
        Try
            cmbtemp3.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


End Class
