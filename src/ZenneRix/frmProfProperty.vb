' Shows the properties of a profile linked to a folder, lets the user edit their values in a grid,
' and on closing writes one row per grid row into a shared DataSet. The constructor stores the
' path and a condition flag. Load calls GetProfile, which fills the profile combo and binds the
' grid through FillProfile(Integer); choosing another profile rebinds it. CustomRowCellEdit picks
' an editor from each row's data type, and CellValueChanged trims and checks values. Closing
' passes every row to FillProfile(Integer, String), with real values only if OK was clicked.
Imports DevExpress.XtraGrid
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid.Views
Public Class frmProfProperty
    ''' <summary>
    ''' Profile id currently bound to the grid; set by GetProfile and FillProfile and stamped onto
    ''' every row written on close.
    ''' </summary>
    Dim intPFID As Short
    ''' <summary>
    ''' Row handle of the last Date row given a date editor, kept as a Short; CellValueChanged uses
    ''' it to trim that row's value.
    ''' </summary>
    Dim inthandle As Short
    Dim strParentpath As String
    ''' <summary>
    ''' Set when a date editor is assigned and cleared once CellValueChanged has trimmed that row.
    ''' </summary>
    Dim blnhandle As Boolean
    Public strPTag As String
    Dim cmbTemp As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim dtpTemp As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Dim spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    ''' <summary>
    ''' Chooses the target DataSet on close: 1 writes to dsCutCopy, 0 to dsDragDrop, any other value
    ''' writes nothing.
    ''' </summary>
    Dim intCondition As Short
    ''' <summary>
    ''' True only after OK is clicked; Closing uses it to decide whether edited values or blanks are
    ''' written.
    ''' </summary>
    Dim blnOK As Boolean

    Public Sub New(ByVal strPath As String, ByVal intCond As Short)
        MyBase.New()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Both fields get the same path; GetProfile takes the folder id from each of them
            ' separately.
            strParentpath = strPath
            strPTag = strPath
            intCondition = intCond
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub frmProfProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            ' Reset on every load so a later close without OK writes blank values.
            blnOK = False
            GetProfile()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try
            ' The combo item's data holds the profile id as a string (see GetProfile), so it is
            ' converted back to a number here.
            FillProfile(CInt(CType(cmbProfile.SelectedItem, DataItem).GetData))
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub GetProfile()
        Try
            Dim cmdProf As FbCommand
            Dim intprofile As Integer
            Dim strProfile As String
            Dim drProf1, drProf2 As FbDataReader
            If Not strParentpath Is Nothing Then
                ' The reader loop below keeps only the last row, so the profile chosen is the one
                ' ordered last by DEFAULTPROFILE.
                cmdProf = New FbCommand("select PF.profileid,PF.profilename from PROFILE PF, FOLDERPROFILE FP where PF.profileid = FP.PROFILEID AND FP.FOLDERID = @FolderId ORDER BY  FP.DEFAULTPROFILE ", fbcon)
                ' The folder id is the text after the last backslash, e.g. "A\B\34" gives "34";
                ' with no backslash LastIndexOf returns -1 and the whole path is used.
                cmdProf.Parameters.Add("@FolderId", strParentpath.Substring(strParentpath.LastIndexOf("\") + 1))
                Try
                    drProf1 = cmdProf.ExecuteReader()
                    ' With no rows, strProfile stays Nothing and intprofile stays 0, so
                    ' FillProfile(0) binds an empty result.
                    While drProf1.Read
                        strProfile = drProf1.Item("PROFILENAME")
                        intprofile = drProf1.Item("PROFILEID")
                    End While
                Finally
                    If Not drProf1 Is Nothing Then drProf1.Close()
                    cmdProf.Dispose()
                End Try
                ' Second query lists every profile linked to the folder, unordered, to populate
                ' the combo.
                cmdProf = New FbCommand
                cmdProf.Connection = fbcon
                cmdProf.CommandText = "Select pf.Profileid,pf.Profilename from Profile pf,folderprofile fp where (fp.folderid = @FolderTag) and (pf.profileid = fp.profileid)"
                cmdProf.Parameters.Add("@FolderTag", strPTag.Substring(strPTag.LastIndexOf("\") + 1))
                Try
                    drProf2 = cmdProf.ExecuteReader()
                    cmbProfile.Properties.Items.Clear()
                    While drProf2.Read()
                        ' Each item shows the profile name and carries the id as a string for
                        ' cmbProfile_SelectedIndexChanged.
                        cmbProfile.Properties.Items.Add(New DataItem(CStr(drProf2.Item("PROFILENAME")), CStr(drProf2.Item("PROFILEID")), Nothing))
                    End While
                Finally
                    If Not drProf2 Is Nothing Then drProf2.Close()
                    cmdProf.Dispose()
                End Try

                ' The text is set after the items are loaded so it can match one of them.
                cmbProfile.Text = strProfile
                intPFID = intprofile
                FillProfile(intprofile)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub FillProfile(ByVal intProfID As Integer)
        Try
            Dim dsProfile As New DataSet
            Dim daProfile As FbDataAdapter
            Dim strSql As String
            intPFID = intProfID
            ' The id is an Integer, so concatenation yields only digits.
            strSql = "select P.PROPERTYID,P.PROPERTYNAME,S.DEFAULTVALUE,P.DATATYPE  FROM PROPERTIES P, PROFILEPROPERTIES S, PROFILE  PF WHERE P.PROPERTYID=S.PROPERTYID  AND PF.PROFILEID=S.PROFILEID  AND PF.PROFILEID =" & intProfID
            daProfile = New FbDataAdapter(strSql, fbcon)
            daProfile.Fill(dsProfile, "Profile")
            ' Column positions follow the SELECT: 0 PROPERTYID, 1 PROPERTYNAME, 2 DEFAULTVALUE, 3
            ' DATATYPE. The indexes here, in CustomRowCellEdit and in Closing depend on this
            ' order.
            gdProfile.DataSource = dsProfile.Tables(0)
            ' The id and data type columns are hidden but still read by the other handlers.
            GridViewProp.Columns(0).Visible = False
            GridViewProp.Columns(3).Visible = False

            GridViewProp.Columns(1).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(1).Width = 45
            GridViewProp.Columns(1).OptionsColumn.AllowSize = True
            GridViewProp.Columns(3).OptionsColumn.AllowSize = False
            GridViewProp.Columns(1).Caption = "Property"
            GridViewProp.Columns(2).Caption = "Value"
            GridViewProp.OptionsCustomization.AllowSort = False
            gdProfile.Refresh()
            daProfile.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub GridViewProp_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewProp.CellValueChanged
        Try
            ' After a date editor was assigned, only the text before the first space of that row's
            ' value is kept, so "X Y" becomes "X".
            If blnhandle = True Then
                If IsDBNull(GridViewProp.GetRowCellValue(CType(inthandle, Integer), "DEFAULTVALUE")) = False Then
                    Dim strVal As String
                    Dim array(2) As String

                    strVal = CType(GridViewProp.GetRowCellValue(CType(inthandle, Integer), "DEFAULTVALUE"), String)
                    If strVal <> Nothing Then
                        array = strVal.Split(" ")
                        ' Cleared before SetRowCellValue so the CellValueChanged it raises again
                        ' skips this branch.
                        blnhandle = False
                        GridViewProp.SetRowCellValue(CType(inthandle, Integer), "DEFAULTVALUE", array(0).ToString)
                    End If
                    blnhandle = False
                End If

                blnhandle = False
            End If
            ' Any edited value that CheckPropertyValue reports as true is cleared, and message A33
            ' is shown.
            If CheckPropertyValue(GridViewProp.GetRowCellValue(e.RowHandle, "DEFAULTVALUE").ToString) = True Then
                Me.GridViewProp.SetRowCellValue(e.RowHandle, "DEFAULTVALUE", "")
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub GridViewProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridViewProp.CustomRowCellEdit
        Try
            If e.Column.FieldName = "DEFAULTVALUE" Then
                ' The hidden data type column decides the editor; a new repository item is created
                ' each time the event fires for the cell.
                If GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Date" Then
                    dtpTemp = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
                    e.RepositoryItem = dtpTemp
                    ' Remembered so CellValueChanged can trim the value this editor writes.
                    inthandle = CType(e.RowHandle, Int16)
                    blnhandle = True

                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Numeric" Then
                    Dim strarr(1) As String
                    spnNum = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
                    e.RepositoryItem = spnNum

                ElseIf GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)) = "Static" Then
                    Dim cmdMat As FbCommand
                    Dim drMat As FbDataReader
                    cmbTemp = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
                    cmbTemp.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                    cmdMat = New FbCommand("Select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID =" & GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)), fbcon)
                    drMat = cmdMat.ExecuteReader
                    While drMat.Read
                        cmbTemp.Items.Add(drMat.Item("PROPERTYVALUE"))
                    End While
                    e.RepositoryItem = cmbTemp
                    drMat.Close()
                    cmdMat.Dispose()
                End If

            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Set before Close so the Closing handler writes the edited values rather than blanks.
            blnOK = True
            Me.Close()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row with profileid, PropertyId and PropertyValue to the "Profile" table of the
    ''' DataSet chosen by intCondition. Exceptions are swallowed without any message.
    ''' </summary>
    Private Sub FillProfile(ByVal propertyid As Integer, ByVal propval As String)
        Try
            Dim drProp As DataRow
            If intCondition = 1 Then
                drProp = dsCutCopy.Tables("Profile").NewRow
                drProp.Item(dsCutCopy.Tables("Profile").Columns("profileid")) = intPFID
                drProp.Item(dsCutCopy.Tables("Profile").Columns("PropertyId")) = propertyid
                drProp.Item(dsCutCopy.Tables("Profile").Columns("PropertyValue")) = propval
                dsCutCopy.Tables("Profile").Rows.Add(drProp)
            ElseIf intCondition = 0 Then
                drProp = dsDragDrop.Tables("Profile").NewRow
                drProp.Item(dsDragDrop.Tables("Profile").Columns("profileid")) = intPFID
                drProp.Item(dsDragDrop.Tables("Profile").Columns("PropertyId")) = propertyid
                drProp.Item(dsDragDrop.Tables("Profile").Columns("PropertyValue")) = propval
                dsDragDrop.Tables("Profile").Rows.Add(drProp)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmProfProperty_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Dim propertyid As Integer
            Dim i As Integer
            Dim strVal As String
            ' Every grid row is written. For Date rows, DBNull gives "", an empty string gives
            ' today's date in MM/dd/yyyy form, and anything else is kept as is.
            For i = 0 To GridViewProp.RowCount - 1
                propertyid = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0))
                If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(3)) = "Date" Then
                    If IsDBNull(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))) = True Then
                        strVal = ""
                    Else
                        If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) = "" Then
                            strVal = Format(Today, "MM/dd/yyyy")
                        Else
                            strVal = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))
                        End If
                    End If
                Else
                    ' Convert.ToString turns a null cell into "" rather than throwing.
                    strVal = Convert.ToString(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)))
                End If
                ' Without OK the rows are still added, but each value is empty.
                If blnOK = True Then
                    FillProfile(propertyid, strVal)
                Else
                    strVal = ""
                    FillProfile(propertyid, strVal)
                End If
            Next

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
