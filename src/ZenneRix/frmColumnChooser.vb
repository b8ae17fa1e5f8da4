' Shows and saves which of six optional grid columns are visible on the main form's active grid
' view. On load, createtable reads the stored flags from the Firebird table selcolumn and checks
' or unchecks the list items. On OK, btnOk_Click applies the checked states to the grid and saves
' them as "1"/"0" flags through the UPDATECOLUMN stored procedure. Both methods rely on the items'
' positions: 0 to 5 map to Description, Size1, Created Date, Modified Date, Accessed Date and
' Version.
Imports System.Data
Imports DevExpress
Imports FirebirdSql.Data.Firebird

Public Class frmColumnChooser
    Inherits DevExpress.XtraEditors.XtraForm
    Private dset As DataSet
    Private fbadpcol As FbDataAdapter
    Dim dtable As New DataTable("col")
    Dim dr As DataRow
    Dim dc(2) As DataColumn

    ''' <summary>
    ''' CheckOnClick lets one click toggle an item before createtable overwrites the states with the
    ''' stored flags.
    ''' </summary>
    Private Sub frmColumnChooser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            ClboxColumn.CheckOnClick = True
            createtable()
        Catch excep As Exception
            If Show_Error Then MessageBox.Show(excep.ToString)
        End Try
    End Sub

    Private Sub chkreqfield_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkreqfield.Click
        Try

        Catch excep As Exception
            If Show_Error Then MessageBox.Show(excep.ToString)
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Using cmdColumn As New FbCommand("UPDATECOLUMN")
            cmdColumn.CommandType = CommandType.StoredProcedure
            ' The shared fbcon must already be open, because ExecuteNonQuery throws on a closed
            ' connection.
            cmdColumn.Connection = fbcon

            If ClboxColumn.Items.Item(0).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Description").VisibleIndex = -1
                cmdColumn.Parameters.Add("@DES", "0")
            Else
                objMain.gvActiveView.Columns("Description").VisibleIndex = 2
                cmdColumn.Parameters.Add("@DES", "1")
            End If

            If ClboxColumn.Items.Item(1).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Size1").VisibleIndex = -1
                cmdColumn.Parameters.Add("@SZE1", "0")
            Else
                objMain.gvActiveView.Columns("Size1").VisibleIndex = 3
                cmdColumn.Parameters.Add("@SZE1", "1")
            End If

            If ClboxColumn.Items.Item(2).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Created Date").VisibleIndex = -1
                cmdColumn.Parameters.Add("@CDATE", "0")
            Else
                objMain.gvActiveView.Columns("Created Date").VisibleIndex = 4
                cmdColumn.Parameters.Add("@CDATE", "1")
            End If

            If ClboxColumn.Items.Item(3).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Modified Date").VisibleIndex = -1
                cmdColumn.Parameters.Add("@MDATE", "0")
            Else
                objMain.gvActiveView.Columns("Modified Date").VisibleIndex = 5
                cmdColumn.Parameters.Add("@MDATE", "1")
            End If

            If ClboxColumn.Items.Item(4).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Accessed Date").VisibleIndex = -1
                cmdColumn.Parameters.Add("@ADATE", "0")
            Else
                objMain.gvActiveView.Columns("Accessed Date").VisibleIndex = 6
                cmdColumn.Parameters.Add("@ADATE", "1")
            End If

            If ClboxColumn.Items.Item(5).CheckState = CheckState.Unchecked Then
                objMain.gvActiveView.Columns("Version").VisibleIndex = -1
                cmdColumn.Parameters.Add("@VER", "0")
            Else
                objMain.gvActiveView.Columns("Version").VisibleIndex = 3
                cmdColumn.Parameters.Add("@VER", "1")
            End If

            ' The save runs only after all six columns have been updated. An exception earlier,
            ' such as a missing grid column name, skips both the save and Close, so the dialog
            ' stays open.
            cmdColumn.ExecuteNonQuery()
            End Using
            Me.Close()
        Catch excep As Exception
            If Show_Error Then MessageBox.Show(excep.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each selcolumn field is compared with "1". A match checks the matching item, and any other
    ''' value unchecks it. If the table returns several rows, the last row read decides the states.
    ''' If it returns no rows, the items keep their designer states.
    ''' </summary>
    Private Sub createtable()
        Try

            Using cmdColumn As New FbCommand("Select Description,size1,createddate,modifieddate,accesseddate,versionno from selcolumn", fbcon)
            ' The reader is wrapped in Using so it is released even when an Item lookup throws
            ' inside the loop.
            Dim objread As FbDataReader
            objread = cmdColumn.ExecuteReader
            Using objread
            While objread.Read
                ClboxColumn.Items.Item(0).CheckState = IIf(objread.Item("description") = "1", CheckState.Checked, CheckState.Unchecked)
                ClboxColumn.Items.Item(1).CheckState = IIf(objread.Item("size1") = "1", CheckState.Checked, CheckState.Unchecked)
                ClboxColumn.Items.Item(2).CheckState = IIf(objread.Item("Createddate") = "1", CheckState.Checked, CheckState.Unchecked)
                ClboxColumn.Items.Item(3).CheckState = IIf(objread.Item("modifieddate") = "1", CheckState.Checked, CheckState.Unchecked)
                ClboxColumn.Items.Item(4).CheckState = IIf(objread.Item("accesseddate") = "1", CheckState.Checked, CheckState.Unchecked)
                ClboxColumn.Items.Item(5).CheckState = IIf(objread.Item("versionno") = "1", CheckState.Checked, CheckState.Unchecked)
            End While
            objread.Close()
            End Using
            End Using
        Catch excep As Exception
            If Show_Error Then MessageBox.Show(excep.ToString)
        End Try
    End Sub
End Class
