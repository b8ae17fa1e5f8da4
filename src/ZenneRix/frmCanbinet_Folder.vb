Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors.DXErrorProvider
Imports MelraNex_Enterprise
Imports System.ServiceProcess
Imports System.Configuration.Install
''' <summary>
''' Dialog that creates a cabinet or a folder, links profiles with one default, and stores the
''' chosen audit events in one Firebird transaction. Save does anything only when Me.Tag is "Add
''' New" or "Edit".
''' </summary>
Public Class frmCanbinet_Folder
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Declarations "
    Private blnFrm As Boolean
    Public node As TreeListNode
    Public strmaxTag As String
    Dim profTable As New DataTable("PROPERTY")
    Dim profCol As DataColumn
    Dim myDataRow As DataRow
    Dim myTrans As FbTransaction
    Dim strMaxID, strFDMax As String
    Dim objAuditTrail As New clsAudit_Trail
    Dim fbcmdGroup As FbCommand
    Dim dsFileright As DataSet
    Dim dtRight As New DataTable("Fileright")
    Dim dsUser As New DataSet
    Dim tableName As String
    Dim fileFolderid, fileFolderParentid As String
    Dim bolcheck As Boolean
    Public blnOpenvault As Boolean
#End Region
#Region " Constructor "
    ''' <summary>
    ''' blnForm selects cabinet mode (True) or folder mode (False). For a folder, anode's Tag or its
    ''' column 1 supplies the parent id.
    ''' </summary>
    Public Sub New(ByVal blnForm As Boolean, ByVal anode As TreeListNode)
        MyBase.New()
        blnFrm = blnForm
        node = anode
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region
#Region " Form Events "
    Private Sub frmCanbinet_Folder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadApplicationIcon(Me)
        txtName.Focus()

        ' The dialog opens collapsed at height 144, which shows only the name group. btnAdvance
        ' expands it to 469 to reveal the tabs.
        Me.Height = 144
        Try
            ' Cabinet mode fills the icon combo, marks every profile as added and makes the first
            ' one the default. Folder mode hides the icon, then copies profiles and audit settings
            ' from the parent.
            If blnFrm Then
                Call fillImageCombo()
                Me.Text = strDPETitle.Trim() & " - New Cabinet"
                lblName.Text = "Cabinet Name:"
                lblFolProf.Text = "Cabinet Profile"
                ' Me.Tag is set by the caller. Profiles load only for "Add New" under a node with
                ' a non-blank Tag.
                If node.Tag.Trim <> "" And Me.Tag = "Add New" Then
                    Call loaddata()
                End If
            Else
                Me.Text = strDPETitle.Trim() & " - New Folder"
                lblName.Text = "Folder Name:"
                cmbIcon.Visible = False
                Label2.Visible = False
                If node.Tag.Trim <> "" And Me.Tag = "Add New" Then
                    ' When the Tag starts with "DR", the parent id is read from column 1;
                    ' otherwise the Tag itself is the parent id.
                    If node.Tag.ToString.StartsWith("DR") Then
                        Call loaddata(node(1))
                        fileFolderParentid = node(1)
                    Else
                        Call loaddata(node.Tag)
                        fileFolderParentid = node.Tag
                    End If
                    Call SetParentSettings()
                End If
            End If
            ' Ending on index 0 lets SelectedPageChanged run its page-0 branch, which moves focus
            ' into txtName. The designer starts on the Profile page.
            tabbctrlNew.SelectedTabPageIndex = 1
            tabbctrlNew.SelectedTabPageIndex = 0

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        ' Image 1 is the collapsed-state image, the same pairing btnAdvance_Click uses.
        btnAdvance.Image = ImageCollection(1)
    End Sub

    ''' <summary>
    ''' Copies the parent's audit and version flags and its audit event choices into the checkboxes,
    ''' so a new folder starts with its parent's settings. fileFolderParentid must be set before
    ''' this runs.
    ''' </summary>
    Private Sub SetParentSettings()
        Try
            Dim fwcmd As New FbCommand("select auditflag,versionflag from folderstructure where folderid = @FID", fbcon)
            fwcmd.Parameters.Add("@FID", fileFolderParentid)
            Dim fbReader As FbDataReader = fwcmd.ExecuteReader()
            While fbReader.Read()
                ' Only "F" clears the box; any other value, including "T", checks it.
                If fbReader.Item("auditflag") = "F" Then
                    Me.chkSetAudit.Checked = False
                Else
                    Me.chkSetAudit.Checked = True
                End If
                If fbReader.Item("versionflag") = "F" Then
                    Me.chkSetVersion.Checked = False
                Else
                    Me.chkSetVersion.Checked = True
                End If
            End While
            fbReader.Close()
            fwcmd.Dispose()
            fwcmd = New FbCommand("select subsettings,Aadd,acopy,amove,aviewed,arename,movedtotrash,arestored,versionchanged,ascanned,checkedin,checkedout,profilechanged,permanentdeleted,subsettings,changeaudit from audittrail where fileid=@FID", fbcon)
            fwcmd.Parameters.Add("@FID", fileFolderParentid)
            fbReader = fwcmd.ExecuteReader()
            While fbReader.Read()
                ' Only 0 and 1 change a box; any other value leaves the checkbox as it was.
                If fbReader.Item("aadd") = 0 Then
                    chkAdd.Checked = False
                ElseIf fbReader.Item("aadd") = 1 Then
                    chkAdd.Checked = True
                End If

                If fbReader.Item("acopy") = 0 Then
                    chkCopy.Checked = False
                ElseIf fbReader.Item("acopy") = 1 Then
                    chkCopy.Checked = True
                End If


                If fbReader.Item("amove") = 0 Then
                    chkMove.Checked = False
                ElseIf fbReader.Item("amove") = 1 Then
                    chkMove.Checked = True
                End If

                If fbReader.Item("aviewed") = 0 Then
                    chkView.Checked = False
                ElseIf fbReader.Item("aviewed") = 1 Then
                    chkView.Checked = True
                End If

                If fbReader.Item("arename") = 0 Then
                    chkRename.Checked = False
                ElseIf fbReader.Item("arename") = 1 Then
                    chkRename.Checked = True
                End If

                If fbReader.Item("movedtotrash") = 0 Then
                    chkMoved2Trash.Checked = False
                ElseIf fbReader.Item("movedtotrash") = 1 Then
                    chkMoved2Trash.Checked = True
                End If


                If fbReader.Item("arestored") = 0 Then
                    chkRestore.Checked = False
                ElseIf fbReader.Item("arestored") = 1 Then
                    chkRestore.Checked = True
                End If


                If fbReader.Item("versionchanged") = 0 Then
                    chkVersion.Checked = False
                ElseIf fbReader.Item("versionchanged") = 1 Then
                    chkVersion.Checked = True
                End If

                If fbReader.Item("ascanned") = 0 Then
                    chkScanned.Checked = False
                ElseIf fbReader.Item("ascanned") = 1 Then
                    chkScanned.Checked = True
                End If

                If fbReader.Item("checkedin") = 0 Then
                    chkCheckedin.Checked = False
                ElseIf fbReader.Item("checkedin") = 1 Then
                    chkCheckedin.Checked = True
                End If

                If fbReader.Item("checkedout") = 0 Then
                    chkCheckedout.Checked = False
                ElseIf fbReader.Item("checkedout") = 1 Then
                    chkCheckedout.Checked = True
                End If
                If fbReader.Item("profilechanged") = 0 Then
                    chkProfile.Checked = False
                ElseIf fbReader.Item("profilechanged") = 1 Then
                    chkProfile.Checked = True
                End If
                If fbReader.Item("permanentdeleted") = 0 Then
                    chkPerDeleted.Checked = False
                ElseIf fbReader.Item("permanentdeleted") = 1 Then
                    chkPerDeleted.Checked = True
                End If
                If fbReader.Item("changeaudit") = 0 Then
                    ChkAudit.Checked = False
                ElseIf fbReader.Item("changeaudit") = 1 Then
                    ChkAudit.Checked = True
                End If
            End While
            fbReader.Close()
            fwcmd.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region " Load Sub Settings "
    ' loaddata() and createtable() to display 
    ' Default drawer profile as selected and allow add (edit)
    ' of other drawers/cabinets from folder properties screen, 
    ' hence copied from frmNewDrawer and made amendments 
    Private Sub loaddata(Optional ByVal strParentID As String = Nothing)
        ' Order matters here. createtable binds profTable, which creates the grid columns that
        ' readprofile then assigns editors to. For a new folder, the parent's FOLDERPROFILE
        ' decides the default. A cabinet passes no argument, so every profile is added and row 0
        ' becomes the default.
        Try
            Dim fbcn As FbCommand
            Dim fbread As FbDataReader

            ' Call the create table procedure to 
            'initialize the datatables and columns
            Call createtable()
            Call readprofile()
            If strParentID = Nothing And Me.Tag = "Edit" Then
                'Only for folder profile
            ElseIf Me.Tag = "Add New" And Not blnFrm Then
                ' This branch needs strParentID to be set.
                fbcn = New FbCommand("Select PROFILEID,DEFAULTPROFILE FROM FOLDERPROFILE WHERE FOLDERID =@FID", fbcon)
                fbcn.Parameters.Add("@FID", strParentID.Trim)
                fbread = fbcn.ExecuteReader()
                If fbread.Read = True Then
                    For i As Integer = 0 To dgridviewprof.RowCount - 1
                        dgridviewprof.SetRowCellValue(i, dgridviewprof.Columns("Add"), "1")
                        ' Only the first FOLDERPROFILE row is read. The parent's default carries
                        ' over only when that first row is the default one, and every profile is
                        ' still marked as added.
                        If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")) = fbread("PROFILEID") AndAlso fbread("DEFAULTPROFILE") = "1" Then
                            dgridviewprof.SetRowCellValue(i, dgridviewprof.Columns("Default"), "1")
                        End If
                    Next
                End If
                fbread.Close()
                fbcn.Dispose()
            Else

                For i As Integer = 0 To dgridviewprof.RowCount - 1
                    dgridviewprof.SetRowCellValue(i, dgridviewprof.Columns("Add"), "1")
                Next
                dgridviewprof.SetRowCellValue(0, "Default", "1")
            End If
            ' ProfileID is hidden, and Add is hidden below. The user sees only the name,
            ' description and Default columns, while Add still drives validation and saving.
            dgridviewprof.Columns("ProfileID").VisibleIndex = -1
            dgridviewprof.Columns("Profile Name").Caption = "Profile"
            dgridviewprof.Columns("Description").Caption = "Description"

            dgridviewprof.Columns("Add").Width = 40
            dgridviewprof.Columns("Profile Name").Width = 100
            dgridviewprof.Columns("Description").Width = 200
            dgridviewprof.Columns("Default").Width = 55

            dgridviewprof.Columns("Profile Name").OptionsColumn.AllowEdit = False
            dgridviewprof.Columns("Description").OptionsColumn.AllowEdit = False
            dgridviewprof.Columns("Default").OptionsColumn.AllowEdit = True
            dgridviewprof.Columns("Add").OptionsColumn.AllowEdit = True
            dgridviewprof.Columns("Add").SortOrder = DevExpress.Data.ColumnSortOrder.None
            dgridviewprof.Columns("Default").SortOrder = DevExpress.Data.ColumnSortOrder.None
            dgridviewprof.Columns("Add").VisibleIndex = -1
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Column order is fixed because readprofile fills rows by position 0 to 4: Add, ProfileID,
    ''' Profile Name, Description, Default. profTable is a field, so a second call would add
    ''' duplicate column names and throw.
    ''' </summary>
    Private Sub createtable()
        Try
            profCol = New DataColumn()
            profCol.DataType = System.Type.GetType("System.String")
            profCol.ColumnName = "Add"
            profTable.Columns.Add(profCol)
            'set the value for the add chk box column to true
            'add new row to datatable each time a property name is added
            profCol = New DataColumn()
            profCol.DataType = System.Type.GetType("System.Int32")
            profCol.ColumnName = "ProfileID"
            profTable.Columns.Add(profCol)

            'Add ProfileName column
            profCol = New DataColumn()
            profCol.DataType = System.Type.GetType("System.String")
            profCol.ColumnName = "Profile Name"
            profTable.Columns.Add(profCol)

            'Add ProfileDesc column
            profCol = New DataColumn()
            profCol.DataType = System.Type.GetType("System.String")
            profCol.ColumnName = "Description"
            profTable.Columns.Add(profCol)


            'add new row to datatable each time a property name is added
            profCol = New DataColumn()
            profCol.DataType = System.Type.GetType("System.String")
            profCol.ColumnName = "Default"
            profTable.Columns.Add(profCol)

            dgridProfile.DataSource = profTable
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Add and Default hold "1" or "0" strings. The check editors map those two values and show
    ''' DBNull as unchecked. The numeric 0 written below is stored by the string column as "0".
    ''' </summary>
    Private Sub readprofile()
        Try
            Dim fbcn As New FbCommand("Select profileid,profilename,profiledesc from profile", fbcon)
            chkreqfield = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            chkreqfield.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
            dgridProfile.RepositoryItems.Add(chkreqfield)

            dgridviewprof.Columns("Add").ColumnEdit = chkreqfield
            chkreqfield.ValueChecked = "1"
            chkreqfield.ValueUnchecked = "0"
            chkreqfield.ValueGrayed = DBNull.Value

            dgridviewprof.Columns("Default").VisibleIndex = 4
            deffield = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            deffield.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
            deffield.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
            dgridProfile.RepositoryItems.Add(deffield)

            dgridviewprof.Columns("Default").ColumnEdit = deffield

            deffield.ValueChecked = "1"
            deffield.ValueUnchecked = "0"
            deffield.ValueGrayed = DBNull.Value

            Dim fbread As FbDataReader = fbcn.ExecuteReader()
            While fbread.Read()
                myDataRow = profTable.NewRow
                myDataRow(0) = 0
                myDataRow(1) = fbread("PROFILEID")
                myDataRow(2) = fbread("PROFILENAME")
                myDataRow(3) = fbread("PROFILEDESC")
                myDataRow(4) = 0
                profTable.Rows.Add(myDataRow)
            End While
            fbread.Close()
            fbcn.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the profile selection must be rejected; btnSave_Click shows A21 on True.
    ''' Any row whose Default is "1" makes the selection acceptable. With no default, the selection
    ''' is rejected as soon as one row is added. With no rows, or with no added rows, the function
    ''' returns False.
    ''' </summary>
    Private Function validselected() As Boolean
        Dim i As Short
        Dim count As Short = 0
        Dim addcnt As Short = 0
        Dim nodeprev As Boolean


        For i = 0 To dgridviewprof.RowCount - 1
            If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Default")) = "1" Then
                Return False
            End If
            count = count + 1
        Next
        If count > 0 Then
            For i = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Add")) = True Then
                    Return True
                End If
                addcnt = addcnt + 1
            Next
        End If

        If addcnt > 0 Then
            Return False
        End If
        Return nodeprev
    End Function
    Private Sub savedata(ByVal strfileid As String)
        Try
            Dim cmdProfile As FbCommand
            Dim rowcount As Integer
            cmdProfile = New FbCommand("NEWFOLDERPROFILE", fbcon, myTrans)
            ' Nothing is written unless the node has a non-blank Tag and the form is in "Add New"
            ' mode.
            If node.Tag.Trim <> "" And Me.Tag = "Add New" Then
                For rowcount = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(rowcount, dgridviewprof.Columns("Add")) = True Then
                        With cmdProfile
                            .Parameters.Clear()
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add("@FLID", strfileid.Trim)
                            .Parameters.Add("@PFID", dgridviewprof.GetRowCellValue(rowcount, dgridviewprof.Columns("ProfileID")))
                            If dgridviewprof.GetRowCellValue(rowcount, dgridviewprof.Columns("Default")) = True Then
                                .Parameters.Add("@DFID", "1")
                            Else
                                .Parameters.Add("@DFID", "0")
                            End If
                            .ExecuteNonQuery()
                        End With
                    End If
                Next
            End If
            cmdProfile.Dispose()

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' An empty name is rejected first, so the first-character check below always has a character
    ''' to read. A leading dot is rejected.
    ''' </summary>
    Private Function CheckData() As Boolean
        Try
            If txtName.Text.Trim() = "" Then
                txtName.Focus()
                If blnFrm Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A6"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A7"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                Return False
            End If
            '-------------------------------------------------------
            '". Added condition for \ / : * ? < > | "
            If Checkstring(txtName.Text.Trim(), "/\:*?<>|" & Chr(34)) Then
                ' The message lists the same characters passed to Checkstring, with the double
                ' quote added through Chr(34).
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, "\/:*?<>|" & Chr(34) & " " & Message("A191"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            '-------------------------------------------------------
            If txtName.Text.Trim().Substring(0, 1) = "." Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A213"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If txtName.Text.Trim().EndsWith(".") Then
                ' Trailing dots are removed rather than rejected, so "Reports.." is saved as
                ' "Reports".
                txtName.Text = txtName.Text.TrimEnd(".")
            End If
            Return True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    'New Function added - Code from btnSave_Click event
    Private Function AddNewCabFol() As Boolean
        Try
            Dim cmd As FbCommand
            If blnFrm Then
                If Me.Tag = "Add New" Then
                    If Me.Tag = "Add New" Then
                        ' A cabinet takes two ids: a DRAWER id sent as @CID and a FOLDERSTRUCTURE
                        ' id sent as @FMAX. The audit row and the profile rows are keyed by
                        ' strFDMax, while strmaxTag receives the DRAWER id.
                        strMaxID = GetMaxNo("DRAWERID", "DRAWER", "DR", 10, Nothing)
                        strFDMax = GetMaxNo("FOLDERID", "FOLDERSTRUCTURE", "FD", 10, Nothing)
                        fileFolderid = strFDMax
                        ' Only rows with drflag 'D' count as existing cabinets, matching the @FLG
                        ' "D" that NEWDRAWER receives below. Both sides are upper-cased, so the
                        ' name check ignores case.
                        cmd = New FbCommand("select drawername from drawer where Upper(drawername) = @CNAME and  drflag='D' ", fbcon)
                        cmd.Parameters.Add("@CNAME", UCase(Trim(txtName.Text)))
                        lblFolProf.Text = "Cabinet Profile"
                    End If
                End If
            Else
                If Me.Tag = "Add New" Then
                    If Me.Tag = "Add New" Then
                        strMaxID = GetMaxNo("FOLDERID", "FOLDERSTRUCTURE", "FD", 10, Nothing)
                        fileFolderid = strMaxID
                    End If
                    ' A folder name only has to be unique among folders with the same
                    ' FOLDERHEADER, compared without regard to case.
                    cmd = New FbCommand("select FOLDERNAME from FOLDERSTRUCTURE where Upper(FOLDERNAME) = @FNAME and FOLDERHEADER=@FHEAD", fbcon)
                    cmd.Parameters.Add("@FNAME", UCase(Trim(txtName.Text)))
                    ' The header compared is the last ten characters of the node's column 1 value.
                    cmd.Parameters.Add("@FHEAD", Strings.Right(node.Item(1).Trim.ToString(), 10))
                End If
            End If
            ' IIf evaluates both of its arguments, so ExecuteScalar runs twice here. A non-empty
            ' name coming back means the name is taken, and nothing is written.
            If IIf(cmd.ExecuteScalar() Is DBNull.Value, "", cmd.ExecuteScalar()) <> "" Then
                If blnFrm Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A8") & "'" & Trim(txtName.Text) + "' " & Message("A9"), strDPETitle & " - Cabinet Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A10") & "'" & Trim(txtName.Text) + "' " & Message("A9"), strDPETitle & " - Folder Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                txtName.SelectionStart = 0
                txtName.SelectionLength = Len(txtName.Text)
                txtName.Focus()
                Return False
            End If
            ' The duplicate-name check above runs outside the transaction. Everything from here to
            ' Commit shares myTrans, and the Catch below rolls it back.
            myTrans = fbcon.BeginTransaction
            If blnFrm Then
                cmd = New FbCommand("NEWDRAWER", fbcon, myTrans)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    If Me.Tag = "Add New" Then
                        .Parameters.Add("@INTID", 1)
                    End If
                    .Parameters.Add("@CID", strMaxID.Trim)
                    .Parameters.Add("@CNAME", txtName.Text.Trim)
                    .Parameters.Add("@CDESC", txtDesc.Text.Trim)
                    .Parameters.Add("@FMAX", strFDMax)
                    ' The icon id is the combo index plus 25: index 0 sends 25, and index 3 sends
                    ' 28. With no item selected, SelectedIndex is -1 and 24 is sent.
                    .Parameters.Add("@ICONID", cmbIcon.SelectedIndex + 25)
                    If chkSetAudit.Checked = True Then
                        .Parameters.Add("@AUDITFLAG", "T")
                    Else
                        .Parameters.Add("@AUDITFLAG", "F")
                    End If
                    If chkSetVersion.Checked = True Then
                        .Parameters.Add("@VERSIONFLAG", "T")
                    Else
                        .Parameters.Add("@VERSIONFLAG", "F")
                    End If
                    .Parameters.Add("@FLG", "D")
                    .ExecuteNonQuery()
                    .Dispose()
                End With
                If blnFrm Then
                    If Me.Tag = "Add New" Then
                        objAuditTrail.Save_AuditTrail(0, "0", strFDMax, GetAuditFlags(), myTrans)
                    End If
                End If
            Else
                cmd = New FbCommand("NEWFOLDER", fbcon, myTrans)
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add("@PRF", 1)
                    .Parameters.Add("@SEC", 1)
                    If Me.Tag = "Add New" Then
                        .Parameters.Add("@INTID", 1)
                    ElseIf Me.Tag = "Edit" Then
                        .Parameters.Add("@INTID", 2)
                    End If
                    .Parameters.Add("@FID", strMaxID.Trim)
                    ' For a node whose Tag starts with "DR", the folder header comes from column
                    ' 1; any other node passes its Tag.
                    If node.Tag.Substring(0, 2) = "DR" Then
                        .Parameters.Add("@FHEAD", node(1))
                        fileFolderParentid = node(1)
                    Else
                        .Parameters.Add("@FHEAD", node.Tag)
                        fileFolderParentid = node(1)
                    End If

                    .Parameters.Add("@FNAME", txtName.Text.Trim)
                    .Parameters.Add("@FDELFLG", "0")
                    .Parameters.Add("@FDESC", txtDesc.Text.Trim)
                    If chkSetAudit.Checked = True Then
                        .Parameters.Add("@AUDITFLAG", "T")
                    Else
                        .Parameters.Add("@AUDITFLAG", "F")
                    End If
                    If chkSetVersion.Checked = True Then
                        .Parameters.Add("@VERSIONFLAG", "T")
                    Else
                        .Parameters.Add("@VERSIONFLAG", "F")
                    End If
                    .ExecuteNonQuery()
                    .Dispose()
                End With
                If blnFrm = False Then
                    If Me.Tag = "Add New" Then
                        objAuditTrail.Save_AuditTrail(0, "0", strMaxID, GetAuditFlags(), myTrans)
                    End If
                End If
            End If
            If Me.Tag = "Add New" And blnFrm Then
                Call savedata(strFDMax.Trim)
            End If
            If Me.Tag = "Add New" And Not blnFrm Then
                Call savedata(strMaxID.Trim)
            End If
            cmd.Dispose()
            ' strmaxTag is public. For a cabinet it holds the DRAWER id, and for a folder it holds
            ' the FOLDERSTRUCTURE id.
            strmaxTag = strMaxID
            myTrans.Commit()
            Return True
        Catch ex As Exception
            If Not myTrans Is Nothing Then
                myTrans.Rollback()
                myTrans = Nothing
            End If
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses the myTrans field, which only AddNewCabFol assigns, so call this only while that
    ''' transaction is open.
    ''' </summary>
    Private Sub SaveAuditTrail(ByVal mode As Short, ByVal DrFolId As String)
        Try
            objAuditTrail.Save_AuditTrail(mode, "0", DrFolId, GetAuditFlags(), myTrans)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region " Save and cancel buttons and related functions "
    ''' <summary>
    ''' The dialog returns OK only when AddNewCabFol returns True after its commit. On failure it
    ''' stays open, with the message already shown.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If Not CheckData() Then
                Exit Sub
            End If
            If Me.Tag = "Add New" Or Me.Tag = "Edit" Then
                If validselected() Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A21"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    dgridProfile.Focus()
                    Exit Sub
                Else
                    If AddNewCabFol() Then
                        blnRefreshFlag = True
                        If blnOpenvault = True Then

                            If Me.Tag = "Add New" Then
                                objMain.RefreshTree(objMain.trvExplorer.Nodes.Item(2))
                            End If
                        End If
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the audit event string passed to Save_AuditTrail. It is fifteen 0/1 digits joined by
    ''' "-", with no trailing dash, and each digit's position is its meaning. The order is
    ''' Import/Scan, Check In, Check Out, Copy, Move, Move to Recycle Bin, Delete from Recycle Bin,
    ''' Profile Change, Rename, Restore, Scanned, Version Change, View, Subsettings, Audit Settings
    ''' Change. For example, with only Copy and View checked the result is
    ''' "0-0-0-1-0-0-0-0-0-0-0-0-1-0-0". Inserting or reordering a checkbox here shifts every later
    ''' digit.
    ''' </summary>
    Private Function GetAuditFlags() As String
        Try
            Dim CaptureStr As String

            If chkAdd.Checked = True Then
                CaptureStr = "1-"
            Else
                CaptureStr = "0-"
            End If

            If chkCheckedin.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkCheckedout.Checked = True Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkCopy.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkMove.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkMoved2Trash.Checked = True Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkPerDeleted.Checked = True Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkProfile.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkRename.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkRestore.Checked = True Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkScanned.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkVersion.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkView.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If chkSubsettings.Checked Then
                CaptureStr = CaptureStr + "1-"
            Else
                CaptureStr = CaptureStr + "0-"
            End If

            If ChkAudit.Checked Then
                ' The last flag is appended without a dash, so the full string is always 29
                ' characters: 15 digits and 14 dashes.
                CaptureStr = CaptureStr + "1"
            Else
                CaptureStr = CaptureStr + "0"
            End If

            Return CaptureStr
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Checking "Select all events" turns on every event, including the hidden chkScanned but not
    ''' chkSubsettings. Unchecking it clears the events only when all of them are still on, which
    ''' means the user cleared chkAll directly. When chkAll goes off because chkAdd_CheckedChanged
    ''' saw one event unchecked, this branch leaves the other events as they are.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            If chkAll.Checked = True Then
                ' Each assignment re-enters chkAdd_CheckedChanged, which sets chkAll back to False
                ' while the set is still incomplete. That pass through the Else branch clears
                ' nothing, because not every box is on yet. ChkAudit is set last, and once it is
                ' on, the shared handler checks chkAll again.
                chkAdd.Checked = True
                chkCheckedin.Checked = True
                chkCheckedout.Checked = True
                chkCopy.Checked = True
                chkMove.Checked = True
                chkMoved2Trash.Checked = True
                chkPerDeleted.Checked = True
                chkProfile.Checked = True
                chkRename.Checked = True
                chkRestore.Checked = True
                chkScanned.Checked = True
                chkVersion.Checked = True
                chkView.Checked = True
                ChkAudit.Checked = True
            Else
                If chkAdd.Checked = True And ChkAudit.Checked = True And chkCheckedin.Checked = True And _
                   chkCheckedout.Checked = True And chkCopy.Checked = True And chkMove.Checked = True And _
                   chkMoved2Trash.Checked = True And chkPerDeleted.Checked = True And chkPerDeleted.Checked = True And _
                       chkProfile.Checked = True And chkRename.Checked = True And chkRestore.Checked = True And _
                       chkVersion.Checked = True And chkView.Checked = True Then
                    chkAdd.Checked = False
                    chkCheckedin.Checked = False
                    chkCheckedout.Checked = False
                    chkCopy.Checked = False
                    chkMove.Checked = False
                    chkMoved2Trash.Checked = False
                    chkPerDeleted.Checked = False
                    chkProfile.Checked = False
                    chkRename.Checked = False
                    chkRestore.Checked = False
                    chkScanned.Checked = False
                    chkVersion.Checked = False
                    chkView.Checked = False
                    ChkAudit.Checked = False
                    chkView.Enabled = True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Ids starting with "FL" go to Save_AuditTrail with 1 as the second argument. Other ids go
    ''' with 0 and are also passed to FindFolder. No transaction is used here.
    ''' </summary>
    Private Sub EditAuditTrail(ByVal fileFolderId As String, ByVal strAuditTrail As String)
        Try
            If fileFolderId.Substring(0, 2).Trim = "FL" Then
                objAuditTrail.Save_AuditTrail(1, 1, fileFolderId, strAuditTrail, Nothing)
            Else
                objAuditTrail.Save_AuditTrail(1, 0, fileFolderId, strAuditTrail, Nothing)
                objAuditTrail.FindFolder(fileFolderId, strAuditTrail)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region " Cabinet icon related functions "
    ''' <summary>
    ''' imglist and LargeIcon receive the same images in the same order, so combo index i addresses
    ''' both; cmbIcon_SelectedIndexChanged relies on this. Rows with a null icon are skipped, so a
    ''' combo index counts only the non-null rows. Each call appends to LargeIcon and to the combo
    ''' items, and only imglist is cleared first.
    ''' </summary>
    Public Sub fillImageCombo()
        Try

            'Loading Drawer images from database table to the Image Control
            Dim ds As DataSet
            Dim da As FbDataAdapter
            Dim mstrm As IO.MemoryStream
            Dim k As Int16
            Dim imgbyte() As Byte
            Dim dt As DataTable
            Dim dr As DataRow

            imglist.Images.Clear()
            ds = New DataSet
            da = New FbDataAdapter("select icon from drawericon", fbcon)
            da.Fill(ds)

            For k = 0 To ds.Tables(0).Rows.Count - 1
                If Not IsDBNull(ds.Tables(0).Rows(k).Item("icon")) Then
                    imgbyte = ds.Tables(0).Rows(k).Item("icon")
                    mstrm = New IO.MemoryStream(imgbyte)
                    imglist.Images.Add(Image.FromStream(mstrm))
                    LargeIcon.Images.Add(Image.FromStream(mstrm))
                End If

            Next
            Dim i As Int16 = 0
            cmbIcon.Properties.LargeImages = imglist
            ' After the loop, cmbIcon.Tag holds the last index plus 2, so with 5 icons it is 6.
            For i = 0 To imglist.Images.Count - 1
                'Adding new items to the combobox
                cmbIcon.Properties.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(i))
                'Setting the Tag for the Combobox with 2 (the Image index in the Image Control , DrawerIcon) to 
                ' default Icon <> 0 & 1.
                cmbIcon.Tag = i + 2

            Next

            ' Selecting index 0 raises SelectedIndexChanged, which shows the matching large icon
            ' in PictureBox1.
            If cmbIcon.Properties.Items.Count > 0 Then
                cmbIcon.SelectedIndex = 0

            End If


        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub tabbctrlNew_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tabbctrlNew.SelectedPageChanged
        Try

            'Setting focus to a textbox when the tab changes
            If tabbctrlNew.SelectedTabPageIndex = 0 Then
                grp.Focus()
                txtName.Focus()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Any height below 469 counts as collapsed, so the click expands it; otherwise it collapses
    ''' back to 144.
    ''' </summary>
    Private Sub btnAdvance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdvance.Click
        If Me.Height < 469 Then
            Me.Height = 469
            btnAdvance.Image = ImageCollection(0)
        Else
            Me.Height = 144
            btnAdvance.Image = ImageCollection(1)
        End If
    End Sub
    ''' <summary>
    ''' Keeps Add and Default consistent when Add toggles. Adding a row keeps the existing default.
    ''' Removing a row clears its Default as well, and if exactly one row is still added, that row
    ''' becomes the default. With no default yet, the row being added also becomes the default.
    ''' chkreqfield_KeyUp repeats this logic for the space bar, so change both together.
    ''' </summary>
    Private Sub chkreqfield_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkreqfield.Click
        Try
            Dim i As Int16
            Dim count As Int16
            Dim r As Int16

            For i = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(i, "Default") = "1" Then
                    'find which is the default Property
                    count = count + 1
                    Exit For
                End If
            Next
            If count > 0 Then
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                    deffield.Enabled = True 'if the add field is checked then enable the 
                    'default radio button for that property
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                    profTable.AcceptChanges()
                Else 'if the clicked on field is the default field
                    'set the value of the default field to false
                    count = 0
                    'set the default field to false
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0") 'also uncheck the add field
                    'Unchecking both default If'''
                    profTable.AcceptChanges()
                    For i = 0 To dgridviewprof.RowCount - 1
                        If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                            'find which is the default Property
                            count = count + 1
                            r = i
                        End If
                    Next
                    If count = 1 Then
                        'if only one value
                        dgridviewprof.SetRowCellValue(r, "Default", "1")
                        profTable.AcceptChanges()
                    End If
                End If
            Else
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                    deffield.Enabled = True
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                    profTable.AcceptChanges()
                Else
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                    profTable.AcceptChanges()
                End If
                For i = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                        'find which is the default Property
                        count = count + 1
                        r = i
                    End If
                Next
                If count = 1 Then
                    'if only one value
                    dgridviewprof.SetRowCellValue(r, "Default", "1")
                    profTable.AcceptChanges()
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Moves the single default. The search loop exits at the current default row, so i still
    ''' points at it. Clicking an added, non-default row sets it to "1" and clears row i: with the
    ''' default on row 2, clicking row 4 leaves row 4 at "1" and row 2 at "0". A row that is not
    ''' added cannot take the default while another default exists.
    ''' </summary>
    Private Sub deffield_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles deffield.Click
        Try
            Dim i As Integer
            Dim count As Integer
            For i = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(i, "Default") = "1" Then
                    'find which is the default Property
                    count = count + 1
                    Exit For
                End If
            Next
            If count > 0 Then 'if default property is found
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "1" Then
                    'if the add field is checked then set the default field
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        dgridviewprof.SetRowCellValue(i, "Default", "0")
                        profTable.AcceptChanges() 'set the default field to false
                    End If
                Else 'if the clicked on field is the default field
                    'set the value of the default field to false
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                        profTable.AcceptChanges() 'set the default field to false
                    End If
                End If
            Else 'if this is the first field to be set or no default is found
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "0" Then
                    'if the add field is unchecked
                    ' that is if the default radio button is checked
                    'and the add button is unchecked, set the checked property for 
                    'the default radio button to false
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        profTable.AcceptChanges()
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shared handler that keeps chkAll in step with the event boxes. chkScanned and chkSubsettings
    ''' appear in neither the handler list nor the condition, so their state never affects chkAll.
    ''' Setting chkAll here re-enters chkAll_CheckedChanged.
    ''' </summary>
    Private Sub chkAdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCheckedout.CheckedChanged, _
    chkMove.CheckedChanged, chkCopy.CheckedChanged, chkView.CheckedChanged, chkRename.CheckedChanged, _
    chkRestore.CheckedChanged, chkPerDeleted.CheckedChanged, chkPerDeleted.CheckedChanged, chkMoved2Trash.CheckedChanged, _
    chkCheckedin.CheckedChanged, chkProfile.CheckedChanged, chkVersion.CheckedChanged, ChkAudit.CheckedChanged, chkAdd.CheckedChanged
        If chkAdd.Checked = True And ChkAudit.Checked = True And chkCheckedin.Checked = True And _
           chkCheckedout.Checked = True And chkCopy.Checked = True And chkMove.Checked = True And _
           chkMoved2Trash.Checked = True And chkPerDeleted.Checked = True And chkPerDeleted.Checked = True And _
               chkProfile.Checked = True And chkRename.Checked = True And chkRestore.Checked = True And _
               chkVersion.Checked = True And chkView.Checked = True Then
            chkAll.Checked = True
        Else
            chkAll.Checked = False
        End If
    End Sub

    Private Sub cmbIcon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIcon.SelectedIndexChanged
        ' LargeIcon uses the same index as the combo, as set up in fillImageCombo.
        PictureBox1.Image = LargeIcon.Images(cmbIcon.SelectedIndex)
    End Sub


    ''' <summary>
    ''' Space-bar copy of deffield_Click; keep the two identical.
    ''' </summary>
    Private Sub deffield_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles deffield.KeyUp
        If e.KeyCode = Keys.Space Then
            Try
                Dim i As Integer
                Dim count As Integer
                For i = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(i, "Default") = "1" Then
                        'find which is the default Property
                        count = count + 1
                        Exit For
                    End If
                Next
                If count > 0 Then 'if default property is found
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "1" Then
                        'if the add field is checked then set the default field
                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            profTable.AcceptChanges()
                        Else
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            dgridviewprof.SetRowCellValue(i, "Default", "0")
                            profTable.AcceptChanges() 'set the default field to false
                        End If
                    Else 'if the clicked on field is the default field
                        'set the value of the default field to false
                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            profTable.AcceptChanges()
                        Else
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                            profTable.AcceptChanges() 'set the default field to false
                        End If
                    End If
                Else 'if this is the first field to be set or no default is found
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "0" Then
                        'if the add field is unchecked
                        ' that is if the default radio button is checked
                        'and the add button is unchecked, set the checked property for 
                        'the default radio button to false
                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                            profTable.AcceptChanges()
                        Else
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            profTable.AcceptChanges()
                        End If
                    End If
                End If
            Catch ex As Exception
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Space-bar copy of chkreqfield_Click; keep the two identical.
    ''' </summary>
    Private Sub chkreqfield_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkreqfield.KeyUp
        If e.KeyCode = Keys.Space Then
            Try
                Dim i As Int16
                Dim count As Int16
                Dim r As Int16

                For i = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(i, "Default") = "1" Then
                        'find which is the default Property
                        count = count + 1
                        Exit For
                    End If
                Next
                If count > 0 Then
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                        deffield.Enabled = True 'if the add field is checked then enable the 
                        'default radio button for that property
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                        profTable.AcceptChanges()
                    Else 'if the clicked on field is the default field

                        'set the value of the default field to false
                        count = 0
                        'set the default field to false
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0") 'also uncheck the add field
                        'Unchecking both default If'''
                        profTable.AcceptChanges()
                        For i = 0 To dgridviewprof.RowCount - 1
                            If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                                'find which is the default Property
                                count = count + 1
                                r = i
                            End If
                        Next
                        If count = 1 Then
                            'if only one value
                            dgridviewprof.SetRowCellValue(r, "Default", "1")
                            profTable.AcceptChanges()
                        End If
                    End If


                Else

                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                        deffield.Enabled = True
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                        profTable.AcceptChanges()
                    End If
                    For i = 0 To dgridviewprof.RowCount - 1
                        If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                            'find which is the default Property
                            count = count + 1
                            r = i
                        End If
                    Next
                    If count = 1 Then
                        'if only one value
                        dgridviewprof.SetRowCellValue(r, "Default", "1")
                        profTable.AcceptChanges()
                    End If

                End If
            Catch ex As Exception
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try
        End If
    End Sub

End Class
