' Lets the user reorder the items of one category by moving the focused grid row up or down, and
' stores each move as SRNO updates inside one Firebird transaction. The load handler opens the
' transaction, and every later query and update joins it, so no move is committed until OK. The Up
' and Down buttons swap SRNO between neighbours and reload the grid through FillProperty, which
' rebuilds the shared DataSet. OK either commits (mode "E") or rolls back (mode "N"). Cancel,
' closing and failures also roll back through RollbackSwaps, and blnCancel limits the transaction
' to a single commit or rollback.
Imports FirebirdSql.Data.Firebird
Public Class frmReorder
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Holds the single "ITEM" table, which is rebuilt on every FillProperty call.
    ''' </summary>
    Dim ds As New DataSet()
    Dim CatID As Int16
    Dim SqlStr As String
    Dim openmode As String

    Dim fbTrans As FbTransaction

    ''' <summary>
    ''' Set once the transaction has been committed or rolled back, so that later Cancel or Closing
    ''' handlers leave it alone.
    ''' </summary>
    Dim blnCancel As Boolean = False


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' openmode selects what OK does: "E" commits the new order, "N" discards it. catid picks the
    ''' category whose items are listed.
    ''' </summary>
    Public Sub New(ByVal openmode As String, ByVal catid As Int16)
        MyBase.New()

        Me.openmode = openmode
        CatID = catid

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Reloads the category's items, ordered by SRNO, into a fresh ITEM table and focuses the row
    ''' at orderno, so the moved item stays selected after a move. Clearing the tables first means
    ''' every row starts Unchanged after each reload.
    ''' </summary>
    Private Sub FillProperty(ByVal catid As Int16, ByVal orderno As Int16)
        Dim cmdProp As New FbCommand("Select ITEMID,ITEMNAME,DATATYPE,HIDDENFLAG,SRNO from CATEGORYDETAIL where catid=@catid order by srno")
        Dim AdapterProp As FbDataAdapter
        With cmdProp
            .Connection = fbcon
            .Transaction = fbTrans
        End With
        cmdProp.Parameters.Add("@catid", catid)
        AdapterProp = New FbDataAdapter(cmdProp)

        ds.Tables.Clear()
        AdapterProp.Fill(ds, "ITEM")
        gdCategory.DataSource = ds.Tables("ITEM")
        ' Only the name and type are shown. The ID, flag and SRNO stay in the table for the
        ' updates.
        gvCategory.Columns("ITEMID").VisibleIndex = -1
        gvCategory.Columns("ITEMNAME").VisibleIndex = 0
        gvCategory.Columns("DATATYPE").VisibleIndex = 1
        gvCategory.Columns("HIDDENFLAG").VisibleIndex = -1
        gvCategory.Columns("SRNO").VisibleIndex = -1

        gvCategory.Columns("ITEMNAME").Caption = "Property"
        gvCategory.Columns("DATATYPE").Caption = "Type"

        ' Focusing is skipped for an empty category.
        If gvCategory.RowCount > 0 Then
            gvCategory.FocusedRowHandle = orderno
        End If

    End Sub

    Private Sub frmReorder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'get the application icon
            LoadApplicationIcon(Me)
            ' The transaction stays open from load until OK, Cancel or close, and every command in
            ' the form runs inside it.
            fbTrans = fbcon.BeginTransaction()

            FillProperty(CatID, 0)
            SqlStr = "select catname from category where catid=@catid"
            Dim cmdCheck As New FbCommand(SqlStr, fbcon, fbTrans)
            cmdCheck.Parameters.Add("@catid", CatID)
            Me.txtCatName.Text = cmdCheck.ExecuteScalar()
            ' The Tag keeps the category ID beside its displayed name.
            Me.txtCatName.Tag = CatID
            cmdCheck.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click, btnDown.Click
        Try
            Dim datarow As DataRow
            Dim orderno As Int16
            Dim cmd As FbCommand
            ' The focused handle is also used as the position in the table's default view, which
            ' follows the SRNO order of the query.
            orderno = gvCategory.FocusedRowHandle

            If gvCategory.SelectedRowsCount > 0 Then
                ' Both buttons share this handler, and their Tag, "U" or "D", picks the direction.
                Dim strbtn As String = sender.tag.ToString

                If strbtn = "U" Then

                    'Perform Move operation from down to up
                    If orderno = 0 Then Exit Sub

                    Dim rowCur As DataRow
                    Dim rowPrev As DataRow

                    rowCur = ds.Tables("ITEM").DefaultView(orderno).Row
                    rowPrev = ds.Tables("ITEM").DefaultView(orderno - 1).Row

                    ' Swaps positions by shifting SRNO: if the focused row has 3 and the row above
                    ' has 2, they become 2 and 3.
                    rowCur("SRNO") = Val(rowCur("SRNO")) - 1
                    rowPrev("SRNO") = Val(rowPrev("SRNO")) + 1

                    ' These updates run in the form's transaction, so they stay uncommitted until
                    ' OK.
                    For i As Int16 = 0 To ds.Tables("ITEM").Rows.Count - 1
                        datarow = ds.Tables("ITEM").Rows(orderno)
                        If datarow.RowState = DataRowState.Modified Then
                            SqlStr = "Update categorydetail set srno=@srno where itemid=@itemid"
                            cmd = New FbCommand(SqlStr, fbcon, fbTrans)
                            cmd.Parameters.Add("@srno", ds.Tables("ITEM").Rows(i).Item("SRNO"))
                            cmd.Parameters.Add("@itemid", ds.Tables("ITEM").Rows(i).Item("ITEMID"))
                            cmd.ExecuteNonQuery()
                            cmd.Dispose()
                        End If
                    Next

                    ' Reloading reorders the grid by the new SRNO and keeps focus on the moved
                    ' row, now one place higher.
                    FillProperty(CatID, orderno - 1)
                ElseIf strbtn = "D" Then
                    'Perform Move operation from up to down
                    If orderno = gvCategory.RowCount - 1 Then Exit Sub

                    Dim rowCur As DataRow
                    Dim rowPrev As DataRow

                    rowCur = ds.Tables("ITEM").DefaultView(orderno).Row
                    rowPrev = ds.Tables("ITEM").DefaultView(orderno + 1).Row

                    ' Mirrors the Up case: a focused SRNO of 3 and a next SRNO of 4 become 4 and
                    ' 3.
                    rowCur("SRNO") = Val(rowCur("SRNO")) + 1
                    rowPrev("SRNO") = Val(rowPrev("SRNO")) - 1

                    For i As Int16 = 0 To ds.Tables("ITEM").Rows.Count - 1
                        datarow = ds.Tables("ITEM").Rows(orderno)
                        If datarow.RowState = DataRowState.Modified Then
                            SqlStr = "Update categorydetail set srno=@srno where itemid=@itemid"
                            cmd = New FbCommand(SqlStr, fbcon, fbTrans)
                            cmd.Parameters.Add("@srno", ds.Tables("ITEM").Rows(i).Item("SRNO"))
                            cmd.Parameters.Add("@itemid", ds.Tables("ITEM").Rows(i).Item("ITEMID"))
                            cmd.ExecuteNonQuery()
                            cmd.Dispose()
                        End If
                    Next

                    FillProperty(CatID, orderno + 1)
                End If
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim cmdCheck As FbCommand
        Dim i As Int16 = 0
        Try
            ' In mode "N" the moves are discarded by a rollback, yet the dialog still returns OK.
            If openmode = "N" Then
                RollbackSwaps()

            ElseIf openmode = "E" Then
                Me.Cursor = Cursors.WaitCursor

                ' Writes the SRNO of every row, changed or not, before committing.
                For i = 0 To ds.Tables("ITEM").Rows.Count - 1
                    Dim datarow As DataRow
                    Dim SqlStr As String
                    datarow = ds.Tables("ITEM").Rows(i)

                    SqlStr = "Update categorydetail set srno=@srno where itemid=@itemid"

                    cmdCheck = New FbCommand(SqlStr, fbcon, fbTrans)
                    cmdCheck.Parameters.Add("@srno", ds.Tables("ITEM").Rows(i).Item("SRNO"))
                    cmdCheck.Parameters.Add("@itemid", ds.Tables("ITEM").Rows(i).Item("ITEMID"))
                    cmdCheck.ExecuteNonQuery()
                    cmdCheck.Dispose()
                Next i
                fbTrans.Commit()
                fbTrans.Dispose()
                Me.Cursor = Cursors.Default
                optimizeMemory()

                ' Both modes end the transaction here, so closing the form does not roll it back
                ' again.
                blnCancel = True
            End If
            ' Setting DialogResult closes the modal form. The Closing handler's rollback then does
            ' nothing, because blnCancel is already set.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
            ' A failed write or commit in mode "E" rolls the transaction back through the same
            ' guarded routine.
            RollbackSwaps()
        Finally
            If cmdCheck IsNot Nothing Then cmdCheck.Dispose()
            ' Runs on both success and failure, so the connection is reopened after the
            ' transaction has ended.
            CloseConnection()
            OpenConnection()
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Undoes every swap made since the form loaded, unless a failed OK already rolled back.
        RollbackSwaps()
        CloseConnection()
        OpenConnection()
    End Sub

    Private Sub frmReorder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Covers closing by the title bar. After OK or Cancel, the blnCancel guard makes this call
        ' do nothing.
        RollbackSwaps()
    End Sub

    ' Rolls the swaps back once; blnCancel then marks the transaction as ended.
    Private Sub RollbackSwaps()
        If blnCancel = False Then
            fbTrans.Rollback()
            fbTrans.Dispose()
            blnCancel = True
        End If
    End Sub

End Class
