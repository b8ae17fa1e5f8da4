' Builds and drives the Safevault, General, Repository, Profiles and Others pages of the
' preferences form, recreating each page's controls inside pnlPref whenever a tree node is
' clicked. Clicking Safevault calls SafeLogin and then, depending on blnLoginFlag, builds either
' the category grid with its New/Edit/Delete buttons (setsafecontrol, then catload) or a master
' password prompt (safeload1). The category handlers share fbdapprop, fbdstprop and the CATEGORY
' table bound to gdCategory. After each change they refill that table and refresh the Safevault
' node in objMain's explorer tree. Settings on the Others page come from getXml, and every handler
' shows exceptions only when Show_Error is set.
Imports System.Management
Imports FirebirdSql.Data.Firebird
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.IO

Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Windows Form variable "

#End Region

    ''' <summary>
    ''' Reads the stored login string first. If it is empty, the user is offered the Safevault login
    ''' instead, and the preferences form closes if they decline. Otherwise frmPassword opens as a
    ''' change dialog.
    ''' </summary>
    Private Sub btnChangePass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangePass.Click
        Try
            Dim cmd As FbCommand
            Dim strLoginString As String
            cmd = New FbCommand("select loginstring from setting", fbcon)
            ' Concatenating with "" turns a Nothing result into an empty string, so the check
            ' below covers a missing value as well as an empty one.
            strLoginString = cmd.ExecuteScalar & ""
            If strLoginString = "" Then
                If XtraMessageBox.Show(Message("A122"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                    SafeLogin()
                Else
                    Me.Close()
                End If
            Else
                Dim frm As New frmPassword
                frm.grpPassword.Text = "Change Master Password"
                frm.ShowDialog()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region "Option Treeview"

    ''' <summary>
    ''' Dispatches on the focused node's caption text. Each branch clears pnlPref, builds that
    ''' page's controls, then loads its values. A caption that matches no Case leaves the panel
    ''' untouched.
    ''' </summary>
    Private Sub trvOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvOption.Click

        If Me.trvOption.FocusedNode.GetDisplayText(0) Is Nothing Then
            Exit Sub
        End If
        ' The Case strings must match the tree captions exactly, because the match is on display
        ' text rather than on a node key or tag.
        Select Case Me.trvOption.FocusedNode.GetDisplayText(0)
            Case "General"
                Try
                    Dim str As String
                    lbltitle.Text = "General"
                    pnlPref.Controls.Clear()
                    str = CStr(ChkSysStart.Checked)
                    ' Controls are built before getgensetting runs, so the settings have controls
                    ' to write into.
                    setgencontrol()
                    ChkSysStart.Focus()
                    lblpict.Image = imgPrf.Images(0)
                    getgensetting()
                Catch er As Exception
                    If Show_Error Then
                        MessageBox.Show(er.ToString)
                    End If
                End Try
            Case "Repository"

                Try
                    lblpict.Image = imgPrf.Images(7)
                    lbltitle.Text = "Repository"
                    pnlPref.Controls.Clear()
                    setrepcontrol()
                    getrepsetting()
                    btnBackup.Focus()
                Catch er As Exception
                    If Show_Error Then
                        MessageBox.Show(er.ToString)
                    End If
                End Try
            Case "Profiles"
                Try
                    lbltitle.Text = "Profiles"
                    pnlPref.Controls.Clear()
                    ' The arguments passed here configure the shared profile/property layout for
                    ' the Profiles page. prfload then fills it.
                    setprofprop(1, "Pro&file", "P&roperties")
                    prfload()
                    lblpict.Image = imgPrf.Images(2)
                Catch er As Exception
                    If Show_Error Then
                        MessageBox.Show(er.ToString)
                    End If
                End Try
            Case "Others"

                Try
                    lbltitle.Text = "Others"
                    pnlPref.Controls.Clear()
                    setothercontrol()

                    Dim i As Int16
                    ' DeviceCount of 0 makes the loop run zero times and leaves the list empty.
                    ' The SelectedIndex assignment below then still runs against that empty list.
                    For i = 0 To MCDBurner.DeviceCount - 1
                        ' Keeps only the text after the first comma of each device name. For
                        ' "A,B,C" the item is "B,C". With no comma, IndexOf returns -1, so
                        ' Substring(0) keeps the whole name.
                        cmbDevice.Properties.Items.Add(MCDBurner.DeviceName(i).Substring(MCDBurner.DeviceName(i).IndexOf(",") + 1))
                    Next
                    lblpict.Image = imgPrf.Images(4)
                    ' Val returns 0 for text with no leading number, so a missing BurningDevice
                    ' setting selects index 0. A stored "2" selects the third device.
                    cmbDevice.SelectedIndex = CInt(Val(getXml("BurningDevice")))
                    cmbCd.Text = getXml("CDWriteSpeed")
                    cmbDvd.Text = getXml("DVDWriteSpeed")
                    ' The tick is the inverse of the stored flag: a ShowCDForm value of "False"
                    ' checks chkShow, and any other value, including empty, unchecks it.
                    If getXml("ShowCDForm") = "False" Then
                        chkShow.Checked = True
                    Else
                        chkShow.Checked = False
                    End If
                    ' Only an exact "False" unchecks verification. Any other stored text leaves it
                    ' checked.
                    If getXml("VerifyDisk") = "False" Then
                        cbxVerifyDisk.Checked = False
                    Else
                        cbxVerifyDisk.Checked = True
                    End If
                    ' Here only an exact "True" checks the box, so an absent setting leaves
                    ' reminders enabled.
                    If getXml("Donotpopupreminder") = "True" Then
                        chkNoReminders.Checked = True
                    Else
                        chkNoReminders.Checked = False
                    End If

                    ' CType to Decimal throws on non-numeric or empty text. The catch below then
                    ' stops the rest of this branch, which skips the focus call and blnCDBurning.
                    spinMark.Value = CType(getXml("filetaskduration"), Decimal)
                    cmbDevice.Focus()
                    ' Set only after every Others value has loaded without an exception.
                    blnCDBurning = True
                Catch er As Exception
                    If Show_Error Then
                        MessageBox.Show(er.ToString)
                    End If
                End Try
            Case "Safevault"
                Try
                    ' AcceptButton is pointed at btnoklog before login so Enter submits the
                    ' password. The catch restores btnok if anything fails.
                    Me.AcceptButton = btnoklog
                    lbltitle.Text = "Safevault"
                    pnlPref.Controls.Clear()
                    lblpict.Image = imgPrf.Images(6)
                    blnSafeFirst = True
                    SafeLogin()
                    ' blnLoginFlag is read right after SafeLogin. When it is set, the category
                    ' manager is shown. Otherwise the page falls back to the password prompt built
                    ' by safeload1.
                    If blnLoginFlag = True Then
                        setsafecontrol()
                        catload()
                        gdCategory.Focus()
                        Me.AcceptButton = btnoklog
                    Else
                        ' blnSafeFirst is cleared before the prompt is built, so it stays True
                        ' only while the unlocked category view is up.
                        blnSafeFirst = False
                        safeload1()
                        txtpasswd.Focus()
                    End If
                Catch er As Exception
                    If Show_Error Then
                        MessageBox.Show(er.ToString)
                    End If
                    Me.AcceptButton = btnok
                End Try

        End Select
    End Sub

#End Region

#Region "set safe vault"
    ''' <summary>
    ''' Creates a fresh grid, buttons and groups on each call and assigns them to the form's fields.
    ''' Because btnAddcat, btnEditcat, btnDelcat, btnDisk and btnChangePass have Handles clauses,
    ''' assigning new instances re-attaches their Click handlers. The grid has no data until catload
    ''' binds it.
    ''' </summary>
    Private Sub setsafecontrol()
        Try
            Dim grpCat As New DevExpress.XtraEditors.GroupControl
            grpCat.Location = New System.Drawing.Point(8, 8)
            grpCat.Size = New System.Drawing.Size(392, 188)
            grpCat.TabIndex = 0
            grpCat.Text = "Category"
            pnlPref.Controls.Add(grpCat)
            gvCategory = New DevExpress.XtraGrid.Views.Grid.GridView()
            gdCategory = New DevExpress.XtraGrid.GridControl()
            gvCategory.GridControl = gdCategory
            gvCategory.Name = " gvCategory"
            gvCategory.OptionsBehavior.Editable = False
            gvCategory.OptionsCustomization.AllowFilter = False
            gvCategory.OptionsView.ShowIndicator = False
            gvCategory.OptionsMenu.EnableColumnMenu = False
            gvCategory.OptionsMenu.EnableFooterMenu = False
            gvCategory.OptionsMenu.EnableGroupPanelMenu = False
            gvCategory.OptionsNavigation.UseTabKey = False
            ' MultiSelect is on, but Edit and Delete act only on the focused row.
            gvCategory.OptionsSelection.MultiSelect = True
            gvCategory.OptionsView.ShowGroupPanel = False
            gvCategory.OptionsCustomization.AllowColumnMoving = False
            gdCategory.EmbeddedNavigator.Name = ""
            gdCategory.Location = New System.Drawing.Point(8, 25)
            gdCategory.MainView = gvCategory
            gdCategory.Name = "gdCategory"
            gdCategory.Size = New System.Drawing.Size(260, 155)
            gdCategory.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvCategory})
            grpCat.Controls.Add(gdCategory)

            'Button Setting 
            btnAddcat = New DevExpress.XtraEditors.SimpleButton()
            ' The buttons stack at Y 55, 90 and 125, each placed 35 pixels below the previous
            ' button's top.
            btnAddcat.Location = New System.Drawing.Point(300, 55)
            btnAddcat.Name = "btnaddPfgr "
            btnAddcat.Size = New System.Drawing.Size(75, 25)
            btnAddcat.TabIndex = 1
            btnAddcat.Text = "&New"
            grpCat.Controls.Add(btnAddcat)
            btnEditcat = New DevExpress.XtraEditors.SimpleButton()
            btnEditcat.Location = New System.Drawing.Point(300, btnAddcat.Location.Y + 35)
            btnEditcat.Name = "btneditPfgr "
            btnEditcat.Size = New System.Drawing.Size(75, 25)
            btnEditcat.TabIndex = 2
            btnEditcat.Text = "&Edit"
            grpCat.Controls.Add(btnEditcat)
            btnDelcat = New DevExpress.XtraEditors.SimpleButton()
            btnDelcat.Location = New System.Drawing.Point(300, btnEditcat.Location.Y + 35)
            btnDelcat.Name = " btnDelPfgr "
            btnDelcat.Size = New System.Drawing.Size(75, 25)
            btnDelcat.TabIndex = 3
            btnDelcat.Text = "&Delete"
            grpCat.Controls.Add(btnDelcat)

            'Safevault group and buttons
            Dim grpSafe As New DevExpress.XtraEditors.GroupControl
            grpSafe.Location = New System.Drawing.Point(8, 200)
            grpSafe.Size = New System.Drawing.Size(392, 110)
            grpSafe.Text = "Safevault"
            pnlPref.Controls.Add(grpSafe)
            Dim lblpass As New Label
            lblpass.Location = New System.Drawing.Point(12, 37)
            lblpass.Name = "lblpassdisk"
            lblpass.Size = New System.Drawing.Size(250, 16)
            lblpass.Text = "Make Master Password Recovery Disk"
            grpSafe.Controls.Add(lblpass)


            Dim lblmps As New Label
            ' Placed 37 pixels below the recovery-disk label, at Y 74, in line with the Change
            ' button at Y 73.
            lblmps.Location = New System.Drawing.Point(12, lblpass.Location.Y + 37)
            lblmps.Size = New System.Drawing.Size(160, 16)
            lblmps.Text = "Change Master Password"
            grpSafe.Controls.Add(lblmps)

            btnDisk = New DevExpress.XtraEditors.SimpleButton
            btnDisk.Location = New System.Drawing.Point(300, 35)
            btnDisk.Size = New System.Drawing.Size(75, 25)
            btnDisk.Text = "&Create Disk"
            grpSafe.Controls.Add(btnDisk)


            btnChangePass = New DevExpress.XtraEditors.SimpleButton
            btnChangePass.Location = New System.Drawing.Point(300, 73)
            btnChangePass.Size = New System.Drawing.Size(75, 25)
            btnChangePass.Text = "C&hange"
            grpSafe.Controls.Add(btnChangePass)

            ' btnforPass is not created here, so the existing instance is moved into this group.
            grpSafe.Controls.Add(btnforPass)
        Catch Exp As Exception
            If Show_Error Then
                MessageBox.Show(Exp.ToString)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Loads CATID and CATNAME into the shared dataset and binds the grid to that table. The ID
    ''' column stays as column 0 but is hidden, and rows sort by name. The adapter is disposed once
    ''' Fill completes, while the dataset keeps the rows.
    ''' </summary>
    Private Sub catload()
        Try
            fbdapprop = New FbDataAdapter("Select CATID,CATNAME from CATEGORY", fbcon)
            ' Clearing first makes Fill replace the rows rather than append a second copy of every
            ' category.
            fbdstprop.Clear()
            fbdapprop.Fill(fbdstprop, "CATEGORY")
            gdCategory.DataSource = fbdstprop.Tables("CATEGORY")
            ' A VisibleIndex of -1 hides CATID, but it stays as column 0, which the Edit and
            ' Delete handlers read.
            gvCategory.Columns("CATID").VisibleIndex = -1
            gvCategory.Columns("CATNAME").Caption = "Name"
            gvCategory.OptionsSelection.EnableAppearanceFocusedCell = False
            gvCategory.Columns("CATNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending

            If gvCategory.SelectedRowsCount > 0 Then
                gvCategory.MoveFirst()
            End If
            fbdapprop.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmAddCategory in "N" mode with ID 0, then refills the same bound table so the grid
    ''' picks up the new row without rebinding.
    ''' </summary>
    Private Sub btnAddcat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddcat.Click
        Try
            Dim dlgAdd As New frmAddCategory("N", 0)
            dlgAdd.ShowDialog()
            dlgAdd.Dispose()
            fbdapprop = New FbDataAdapter("Select CATID,CATNAME from CATEGORY", fbcon)
            fbdstprop.Clear()
            fbdapprop.Fill(fbdstprop, "CATEGORY")
            fbdapprop.Dispose()
            gdCategory.Focus()
            ' Edit and Delete are re-enabled only when the grid reports a selected row after the
            ' reload.
            If gvCategory.SelectedRowsCount > 0 Then
                btnEditcat.Enabled = True
                btnDelcat.Enabled = True
            End If

            gvCategory.MoveFirst()
            ' When the main window has a Safevault node, its parent is focused before
            ' RefreshSafevault runs so the explorer shows the updated category list.
            If Not objMain.SafeInfoNode Is Nothing Then
                objMain.trvExplorer.SetFocusedNode(objMain.SafeInfoNode.ParentNode)
                objMain.RefreshSafevault(objMain.SafeInfoNode)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub btnDisk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisk.Click
        Try
            makeRecoveryDisk()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Passes "E" and the focused row's CATID to the dialog. CShort throws OverflowException for an
    ''' ID above 32767, and the catch below handles it.
    ''' </summary>
    Private Sub btnEditcat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditcat.Click
        Try
            Dim dlgAdd As New frmAddCategory("E", CShort(gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns(0))))
            dlgAdd.ShowDialog()
            dlgAdd.Dispose()
            fbdapprop = New FbDataAdapter("Select CATID,CATNAME from CATEGORY", fbcon)
            fbdstprop.Clear()
            fbdapprop.Fill(fbdstprop, "CATEGORY")
            fbdapprop.Dispose()
            gdCategory.Focus()
            If gvCategory.SelectedRowsCount > 0 Then
                btnEditcat.Enabled = True
                btnDelcat.Enabled = True
            End If
            gvCategory.MoveFirst()
            If Not objMain.SafeInfoNode Is Nothing Then
                objMain.trvExplorer.SetFocusedNode(objMain.SafeInfoNode.ParentNode)
                objMain.RefreshSafevault(objMain.SafeInfoNode)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Deletes only the focused row's category, and only after confirmation. The prompt's default
    ''' button is No (Button2), so pressing Enter cancels.
    ''' </summary>
    Private Sub btnDelcat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelcat.Click
        Try
            Dim dlgresult As DialogResult
            Dim catid As Int16
            If gvCategory.SelectedRowsCount > 0 Then
                catid = CShort(gvCategory.GetRowCellValue(gvCategory.FocusedRowHandle, gvCategory.Columns(0)))
                dlgresult = XtraMessageBox.Show(Message("A37") & " Category?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If dlgresult = Windows.Forms.DialogResult.Yes Then
                    Dim cmd As New FbCommand("Delete from Category where CATID=@CATID", fbcon)
                    ' The ID goes in as a parameter rather than being concatenated into the SQL,
                    ' and it is widened back to Integer for the command.
                    cmd.Parameters.Add("@CATID", CInt(catid))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    ' The refill uses the same Clear-then-Fill order as the other handlers, so the
                    ' deleted row disappears from the bound grid.
                    fbdapprop = New FbDataAdapter("Select CATID,CATNAME from CATEGORY", fbcon)
                    fbdstprop.Clear()
                    fbdapprop.Fill(fbdstprop, "CATEGORY")
                    fbdapprop.Dispose()

                    If Not objMain.SafeInfoNode Is Nothing Then
                        objMain.trvExplorer.SetFocusedNode(objMain.SafeInfoNode.ParentNode)
                        objMain.RefreshSafevault(objMain.SafeInfoNode)
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Other"

    ''' <summary>
    ''' Marks the task duration as changed on any text change. This includes the one made when the
    ''' Others page assigns a different stored value to spinMark.
    ''' </summary>
    Private Sub spinMark_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spinMark.TextChanged
        blnTask = True
    End Sub
#End Region

#Region "Load Safe In Pref"

    ''' <summary>
    ''' Builds the locked Safevault view inside pnlSafe: a masked password box, a forgot-password
    ''' link, a remember-for-session check box and btnoklog. Each call replaces these fields with
    ''' new controls. No values are loaded here.
    ''' </summary>
    Private Sub safeload1()
        Try


            'panel
            pnlSafe = New DevExpress.XtraEditors.PanelControl
            pnlSafe.Location = New System.Drawing.Point(8, 80)
            pnlSafe.Size = New System.Drawing.Size(392, 152)
            pnlSafe.TabIndex = 0
            pnlPref.Controls.Add(pnlSafe)


            'password
            txtpasswd = New DevExpress.XtraEditors.TextEdit
            txtpasswd.EditValue = ""
            txtpasswd.Location = New System.Drawing.Point(110, 54)
            txtpasswd.Name = "txtpasswd"
            ' Chr(42) is the asterisk, so typed characters are masked.
            txtpasswd.Properties.PasswordChar = Chr(42)
            txtpasswd.Size = New System.Drawing.Size(200, 22)
            txtpasswd.TabIndex = 3
            pnlSafe.Controls.Add(txtpasswd)

            'label password
            lbllog = New Label
            lbllog.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lbllog.ForeColor = System.Drawing.SystemColors.ControlText
            lbllog.Location = New System.Drawing.Point(12, 55)
            lbllog.Name = "lbllog"
            lbllog.Size = New System.Drawing.Size(96, 17)
            lbllog.TabIndex = 4
            lbllog.Text = "Master Password: "
            pnlSafe.Controls.Add(lbllog)


            'label forgot password
            lnkforgot = New LinkLabel
            lnkforgot.AutoSize = True
            lnkforgot.FlatStyle = System.Windows.Forms.FlatStyle.Popup
            lnkforgot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lnkforgot.Location = New System.Drawing.Point(225, 15)
            lnkforgot.Name = "lnkforgot"
            lnkforgot.Size = New System.Drawing.Size(131, 14)
            lnkforgot.TabIndex = 6
            lnkforgot.TabStop = True
            lnkforgot.Text = "Forgot your master password?"
            pnlSafe.Controls.Add(lnkforgot)

            'check
            cbxPassRem = New DevExpress.XtraEditors.CheckEdit
            cbxPassRem.Location = New System.Drawing.Point(12, 88)
            cbxPassRem.Name = "cbxPassRem"
            cbxPassRem.Properties.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
            cbxPassRem.Properties.Appearance.Options.UseFont = True
            cbxPassRem.Properties.Appearance.Options.UseForeColor = True
            cbxPassRem.Properties.Caption = "Remember my master password for this session"
            cbxPassRem.Size = New System.Drawing.Size(364, 17)
            cbxPassRem.TabIndex = 7
            pnlSafe.Controls.Add(cbxPassRem)

            'button ok
            btnoklog = New DevExpress.XtraEditors.SimpleButton
            ' btnoklog is the button that the Safevault branch assigns as AcceptButton, so Enter
            ' in the password box triggers it.
            btnoklog.Location = New System.Drawing.Point(305, 116)
            btnoklog.Name = "btnoklog"
            btnoklog.Size = New System.Drawing.Size(75, 25)
            btnoklog.TabIndex = 9
            btnoklog.Text = "OK"
            pnlSafe.Controls.Add(btnoklog)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

End Class
