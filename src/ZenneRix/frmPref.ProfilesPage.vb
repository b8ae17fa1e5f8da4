' Builds a two-tab area inside the preferences form. One tab lists profiles and the other lists
' properties, and each tab has New, Edit and Delete buttons. setprofprop creates the grids,
' buttons, pages and tab control at runtime and adds them to pnlPref, so it must run before
' prfload, which binds both grids to tables filled from the Firebird connection fbcon. Each click
' handler acts only when its button's Tag is 1. It opens the add or edit dialog modally, then
' clears and refills the same shared dataset table the grid is bound to, so the grid shows the
' database's new state. Each method catches its own exceptions and shows them only when Show_Error
' is True.
Imports FirebirdSql
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views

Partial Public Class frmPref
    Inherits XtraForm


    ''' <summary>
    ''' Creates every control of the Profiles and Properties tabs and stamps i on each Tag, where
    ''' the click handlers read it back as their on/off switch. tab1 and tab2 become the captions of
    ''' the two pages.
    ''' </summary>
    Private Sub setprofprop(ByVal i As Integer, ByVal tab1 As String, ByVal tab2 As String)
        Try
            '''''''''''''Profile grid'''''''''''']
            Me.dgridViewPfgr = New DevExpress.XtraGrid.Views.Grid.GridView
            Me.dgridPfgr = New DevExpress.XtraGrid.GridControl
            ' The view and control are linked both ways here, through GridView.GridControl,
            ' MainView and ViewCollection, so the view renders inside this control.
            Me.dgridViewPfgr.GridControl = Me.dgridPfgr
            Me.dgridViewPfgr.Name = " dgridViewPfgr"
            Me.dgridViewPfgr.OptionsBehavior.Editable = False
            Me.dgridViewPfgr.OptionsCustomization.AllowFilter = False
            Me.dgridViewPfgr.OptionsView.ShowIndicator = False
            Me.dgridViewPfgr.OptionsMenu.EnableColumnMenu = False
            Me.dgridViewPfgr.OptionsMenu.EnableFooterMenu = False
            Me.dgridViewPfgr.OptionsMenu.EnableGroupPanelMenu = False
            Me.dgridViewPfgr.OptionsNavigation.UseTabKey = False
            ' With MultiSelect on, the handlers use SelectedRowsCount > 0 to test whether any row
            ' is selected before editing or deleting.
            dgridViewPfgr.OptionsSelection.MultiSelect = True
            dgridViewPfgr.OptionsView.ShowGroupPanel = False
            Me.dgridViewPfgr.OptionsCustomization.AllowColumnMoving = False
            dgridPfgr.EmbeddedNavigator.Name = ""
            Me.dgridPfgr.Location = New System.Drawing.Point(4, 8)
            dgridPfgr.Name = " dgridPfgr"
            Me.dgridPfgr.MainView = dgridViewPfgr
            Me.dgridPfgr.Size = New System.Drawing.Size(375, 232)
            Me.dgridPfgr.TabIndex = 4
            Me.dgridPfgr.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridViewPfgr})
            Me.dgridPfgr.Tag = i
            ''''''''''''''Add Pref button''''''''''''''''''''''''''''
            Me.btnAddPfgr = New DevExpress.XtraEditors.SimpleButton
            ' The three buttons are 75 wide and step 80 pixels apart, leaving a 5-pixel gap
            ' between them. Their X positions are 147, 227 and 307, and they sit just under the
            ' grid, which ends at Y 240.
            Me.btnAddPfgr.Location = New System.Drawing.Point(147, 244)
            Me.btnAddPfgr.Name = "btnaddPfgr "
            Me.btnAddPfgr.Size = New System.Drawing.Size(75, 25)
            Me.btnAddPfgr.TabIndex = 1
            Me.btnAddPfgr.Text = "&New"
            Me.btnAddPfgr.Tag = i
            ''''''''''''''edit Prot button'''''''''''''''''''''
            Me.btnEditPfgr = New DevExpress.XtraEditors.SimpleButton
            Me.btnEditPfgr.Location = New System.Drawing.Point(Me.btnAddPfgr.Location.X + 80, 244)
            Me.btnEditPfgr.Name = "btneditPfgr "
            Me.btnEditPfgr.Size = New System.Drawing.Size(75, 25)
            Me.btnEditPfgr.TabIndex = 2
            Me.btnEditPfgr.Text = "&Edit"
            Me.btnEditPfgr.Tag = i
            ''''''''''delete pref button'''''
            Me.btnDelPfgr = New DevExpress.XtraEditors.SimpleButton
            Me.btnDelPfgr.Location = New System.Drawing.Point(Me.btnEditPfgr.Location.X + 80, 244)
            Me.btnDelPfgr.Name = " btnDelPfgr "
            Me.btnDelPfgr.Size = New System.Drawing.Size(75, 25)
            Me.btnDelPfgr.TabIndex = 3
            Me.btnDelPfgr.Text = "&Delete"
            Me.btnDelPfgr.Tag = i
            ''''''''''Tab Profile page'''''''''''''''''''''''''
            Me.tabpagePfgr = New DevExpress.XtraTab.XtraTabPage
            Me.tabpagePfgr.Controls.Add(Me.btnClPfgr)
            Me.tabpagePfgr.Controls.Add(Me.btnDelPfgr)
            Me.tabpagePfgr.Controls.Add(Me.btnEditPfgr)
            Me.tabpagePfgr.Controls.Add(Me.btnAddPfgr)
            Me.tabpagePfgr.Controls.Add(Me.dgridPfgr)
            Me.tabpagePfgr.Name = "tabpagePfgr"
            Me.tabpagePfgr.Size = New System.Drawing.Size(389, 272)
            Me.tabpagePfgr.Text = tab1
            Me.tabpagePfgr.Tag = i
            ''''''grid prop''''''''''''''''''''
            Me.dgridViewPrur = New DevExpress.XtraGrid.Views.Grid.GridView
            Me.dgridPrur = New DevExpress.XtraGrid.GridControl
            Me.dgridViewPrur.GridControl = Me.dgridPrur
            Me.dgridViewPrur.Name = "dgridviewPrur"
            Me.dgridViewPrur.OptionsBehavior.Editable = False
            dgridViewPrur.OptionsView.ShowIndicator = False
            Me.dgridViewPrur.OptionsCustomization.AllowFilter = False
            Me.dgridViewPrur.OptionsMenu.EnableColumnMenu = False
            Me.dgridViewPrur.OptionsMenu.EnableFooterMenu = False
            Me.dgridViewPrur.OptionsMenu.EnableGroupPanelMenu = False
            Me.dgridViewPrur.OptionsNavigation.UseTabKey = False
            dgridViewPrur.OptionsView.ShowGroupPanel = False
            dgridViewPrur.OptionsCustomization.AllowColumnMoving = False
            Me.dgridPrur.EmbeddedNavigator.Name = ""
            Me.dgridPrur.Location = New System.Drawing.Point(4, 8)
            Me.dgridPrur.MainView = dgridViewPrur
            Me.dgridPrur.Name = " dgridprur"
            Me.dgridPrur.Size = New System.Drawing.Size(375, 232)
            Me.dgridPrur.TabIndex = 8
            Me.dgridPrur.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridViewPrur})
            Me.dgridPrur.Tag = i
            '''''''''Add prur button'''''''''''''''
            Me.btnAddPrur = New DevExpress.XtraEditors.SimpleButton
            ' The property buttons reuse the same coordinates as the profile buttons because they
            ' sit on a different tab page.
            Me.btnAddPrur.Location = New System.Drawing.Point(147, 244)
            Me.btnAddPrur.Name = "btnAddProp"
            Me.btnAddPrur.Size = New System.Drawing.Size(75, 25)
            Me.btnAddPrur.TabIndex = 5
            Me.btnAddPrur.Text = "&New"
            Me.btnAddPrur.Tag = i
            ''''''''''''''edit Prot button'''''''''''''''''''''
            Me.btnEditPrur = New DevExpress.XtraEditors.SimpleButton
            Me.btnEditPrur.Location = New System.Drawing.Point(Me.btnAddPrur.Location.X + 80, 244)
            Me.btnEditPrur.Name = "btneditprur"
            Me.btnEditPrur.Size = New System.Drawing.Size(75, 25)
            Me.btnEditPrur.TabIndex = 6
            Me.btnEditPrur.Text = "&Edit"
            Me.btnEditPrur.Tag = i
            ''''''''''delete pref button'''''
            Me.btnDelPrur = New DevExpress.XtraEditors.SimpleButton
            Me.btnDelPrur.Location = New System.Drawing.Point(Me.btnEditPrur.Location.X + 80, 244)
            Me.btnDelPrur.Name = " btndelprur"
            Me.btnDelPrur.Size = New System.Drawing.Size(75, 25)
            Me.btnDelPrur.TabIndex = 7
            Me.btnDelPrur.Text = "&Delete"
            Me.btnDelPrur.Tag = i
            Me.tabpagePrur = New DevExpress.XtraTab.XtraTabPage
            Me.tabpagePrur.Controls.Add(Me.btnClPrur)
            Me.tabpagePrur.Controls.Add(Me.dgridPrur)
            Me.tabpagePrur.Controls.Add(Me.btnDelPrur)
            Me.tabpagePrur.Controls.Add(Me.btnEditPrur)
            Me.tabpagePrur.Controls.Add(Me.btnAddPrur)
            Me.tabpagePrur.Name = "tabpageprur"
            Me.tabpagePrur.Size = New System.Drawing.Size(389, 274)
            Me.tabpagePrur.Text = tab2
            Me.tabpagePrur.Tag = i
            Me.tabctrlPfrgr = New DevExpress.XtraTab.XtraTabControl
            Me.tabctrlPfrgr.Controls.Add(Me.tabpagePfgr)
            Me.tabctrlPfrgr.Controls.Add(Me.tabpagePrur)
            Me.tabctrlPfrgr.Location = New System.Drawing.Point(8, 7)
            Me.tabctrlPfrgr.Name = "tabctrlpfrgr"
            ' The Profiles page is shown first when the tab control appears.
            Me.tabctrlPfrgr.SelectedTabPage = Me.tabpagePfgr
            Me.tabctrlPfrgr.Size = New System.Drawing.Size(392, 302)
            Me.tabctrlPfrgr.TabIndex = 1
            Me.tabctrlPfrgr.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabpagePfgr, Me.tabpagePrur})
            Me.tabctrlPfrgr.Tag = i
            ' Nothing built above is visible until the tab control is parented to pnlPref.
            Me.pnlPref.Controls.Add(Me.tabctrlPfrgr)
        Catch ex As Exception
            ' A failure partway through leaves only the controls created so far, and the user sees
            ' nothing unless Show_Error is True.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads both grids and sets their column captions, widths, sorting and button states. The
    ''' grids and views created by setprofprop must already exist, and fbcon must be usable.
    ''' </summary>
    Private Sub prfload()
        Try
            'ProfileProperty Load
            fbdapprop = New FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", fbcon)
            ' Clearing first keeps a reload from appending a second copy of every row to the
            ' PROPERTIES table, because the adapter adds rows without a key to merge on.
            fbdstprop.Clear()
            fbdapprop.Fill(fbdstprop, "PROPERTIES")
            ' Binding to the DataTable creates one grid column per selected field, which is why
            ' the columns can be looked up by field name right after.
            dgridPrur.DataSource = fbdstprop.Tables("PROPERTIES")
            ' A VisibleIndex of -1 hides PROPERTYID, but the column stays at Columns(0), where
            ' btnEditPrur_Click reads the ID of the focused row.
            dgridViewPrur.Columns("PROPERTYID").VisibleIndex = -1
            dgridViewPrur.Columns("PROPERTYNAME").Caption = "Name"
            dgridViewPrur.Columns("PROPERTYDESC").Caption = "Description"
            dgridViewPrur.Columns("DATATYPE").Caption = "Type"
            dgridViewPrur.Columns("DATATYPE").Width = 30
            dgridViewPrur.Columns("PROPERTYNAME").Width = 50
            dgridViewPrur.OptionsSelection.EnableAppearanceFocusedCell = False
            ' Rows are ordered by name ascending, and clicking the description or type header does
            ' not re-sort them.
            dgridViewPrur.Columns("PROPERTYNAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            dgridViewPrur.Columns("PROPERTYDESC").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            dgridViewPrur.Columns("DATATYPE").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            If dgridViewPrur.RowCount > 0 Then
                btnEditPrur.Enabled = True
                btnDelPrur.Enabled = True
            Else
                btnEditPrur.Enabled = False
                btnDelPrur.Enabled = False
            End If
            ' This second check overrides the row-count check above. The Edit and Delete buttons
            ' end up enabled only if the view reports a selected row, and in that case focus moves
            ' to the first row.
            If dgridViewPrur.SelectedRowsCount > 0 Then
                dgridViewPrur.MoveFirst()
                btnEditPrur.Enabled = True
                btnDelPrur.Enabled = True
            Else
                btnEditPrur.Enabled = False
                btnDelPrur.Enabled = False
            End If
            ' Only the adapter is disposed. The filled rows stay in fbdstprop, and every later
            ' refresh builds a new adapter.
            fbdapprop.Dispose()
            'ProfileLoad
            fbdapprof = New FbDataAdapter("Select PROFILEID,PROFILENAME, PROFILEDESC from PROFILE", fbcon)
            fbdstprof.Clear()
            fbdapprof.Fill(fbdstprof, "PROFILE")
            dgridViewPfgr.OptionsSelection.EnableAppearanceFocusedCell = False
            dgridPfgr.DataSource = fbdstprof.Tables("PROFILE")
            ' PROFILEID is hidden but remains at Columns(0), where the profile edit and delete
            ' handlers read it.
            dgridViewPfgr.Columns("PROFILEID").VisibleIndex = -1
            dgridViewPfgr.Columns("PROFILENAME").Caption = "Name"
            dgridViewPfgr.Columns("PROFILEDESC").Caption = "Description"
            dgridViewPfgr.Columns("PROFILENAME").Width = 125
            dgridViewPfgr.Columns("PROFILENAME").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
            dgridViewPfgr.Columns("PROFILEDESC").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False
            fbdapprof.Dispose()
            fbdstprop.Dispose()
            fbdstprof.Dispose()
            btnAddPfgr.Focus()

            If dgridViewPfgr.RowCount > 0 Then
                btnEditPfgr.Enabled = True
                btnDelPfgr.Enabled = True
            Else
                btnEditPfgr.Enabled = False
                btnDelPfgr.Enabled = False
            End If
            ' As with properties, this check decides the final enabled state of the profile Edit
            ' and Delete buttons.
            If dgridViewPfgr.SelectedRowsCount > 0 Then
                dgridViewPfgr.MoveFirst()
                btnEditPfgr.Enabled = True
                btnDelPfgr.Enabled = True
            Else
                btnEditPfgr.Enabled = False
                btnDelPfgr.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Tag holds the i passed to setprofprop, so the button only does something when that value was
    ''' 1.
    ''' </summary>
    Private Sub btnAddPfgr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPfgr.Click
        Try
            If btnAddPfgr.Tag = 1 Then
                Dim p As New frmAddProfile
                p.Text = strDPETitle & " - Create Profile"
                ' ShowDialog blocks until the dialog closes. The refresh below runs whether or not
                ' anything was saved.
                p.ShowDialog()
                p.Dispose()
                fbdapprof = New FbDataAdapter("Select PROFILEID,PROFILENAME, PROFILEDESC from PROFILE", fbcon)
                ' Clear and Fill reuse the same PROFILE DataTable the grid is bound to, so the
                ' grid updates without being rebound.
                fbdstprof.Clear()
                fbdapprof.Fill(fbdstprof, "PROFILE")
                dgridPfgr.Focus()
                dgridViewPfgr.MoveFirst()
                ' This only ever enables the buttons. If nothing is selected after the reload,
                ' they keep whatever state they had.
                If dgridViewPfgr.SelectedRowsCount > 0 Then
                    btnEditPfgr.Enabled = True
                    btnDelPfgr.Enabled = True
                End If
                fbdapprof.Dispose()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' s keeps the focused row handle from before the dialog so the same grid position can be
    ''' selected again after the reload.
    ''' </summary>
    Private Sub btnEditPfgr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditPfgr.Click
        Try
            Dim s As Short
            If btnEditPfgr.Tag = 1 Then
                If dgridViewPfgr.SelectedRowsCount > 0 Then
                    s = dgridViewPfgr.FocusedRowHandle
                    ' The second constructor argument is the PROFILEID read from hidden
                    ' Columns(0). CShort throws an OverflowException for an ID outside the Short
                    ' range, and the outer Catch handles it.
                    Dim p As New frmAddProfile(2, CShort(dgridViewPfgr.GetRowCellValue(dgridViewPfgr.FocusedRowHandle, dgridViewPfgr.Columns(0))))
                    p.Text = strDPETitle & " - Edit Profile"
                    p.ShowDialog()
                    p.Dispose()
                    fbdapprof = New FbDataAdapter("Select PROFILEID,PROFILENAME,PROFILEDESC from PROFILE", fbcon)
                    fbdstprof.Clear()
                    fbdapprof.Fill(fbdstprof, "PROFILE")
                    fbdapprof.Dispose()
                    ' The row is reselected by position in the sorted view, not by profile ID. If
                    ' a rename changes the sort order, a different profile can land at that
                    ' handle.
                    dgridViewPfgr.SelectRow(s)
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the focused profile and its related rows after confirmation. Afterwards it sets the
    ''' button states from the remaining row count.
    ''' </summary>
    Private Sub btnDelPfgr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelPfgr.Click
        Try
            If btnDelPfgr.Tag = 1 Then
                If dgridViewPfgr.SelectedRowsCount > 0 Then
                    Dim del As FbCommand
                    Dim profid As Integer
                    profid = CInt(dgridViewPfgr.GetRowCellValue(dgridViewPfgr.FocusedRowHandle, dgridViewPfgr.Columns(0)))
                    ' The profile with ID 1 is never deleted. The message names it using the
                    ' PROFILENAME value from Columns(1), and Exit Sub skips the button update at
                    ' the end.
                    If profid = 1 Then
                        XtraMessageBox.Show("Cannot Delete " & dgridViewPfgr.GetRowCellValue(dgridViewPfgr.FocusedRowHandle, dgridViewPfgr.Columns(1)) & " Profile", _
                        strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    ' The confirmation text is built from the Message entries A134 and A37, and
                    ' only OK continues. Cancel falls through to the button-state check.
                    If XtraMessageBox.Show(Message("A134") & vbNewLine & Message("A37") & " Profile?", strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                        del = New FbCommand
                        del.Connection = fbcon
                        ' The three deletes run in one transaction. If one throws, all of them are
                        ' rolled back, and the grid row is kept.
                        Dim tx As FbTransaction = fbcon.BeginTransaction()
                        Try
                            del.Transaction = tx
                            ' Rows are removed in this order: fileprofile first, then profile,
                            ' then PROFILEPROPERTIES. All three use the same command object inside
                            ' the transaction.
                            del.CommandText = "Delete from fileprofile where profileid=" & profid
                            del.ExecuteNonQuery()
                            del.CommandText = "Delete from profile where profileid=" & profid
                            del.ExecuteNonQuery()
                            del.CommandText = "Delete from PROFILEPROPERTIES where profileid=" & profid
                            del.ExecuteNonQuery()
                            tx.Commit()
                        Catch
                            tx.Rollback()
                            ' Rethrowing sends the error to the outer Catch, so DeleteRow below is
                            ' skipped and the grid still shows the profile.
                            Throw
                        Finally
                            tx.Dispose()
                            del.Dispose()
                        End Try
                        ' The row is removed only from the bound table in memory. No reload
                        ' follows, because the database rows were already deleted and committed.
                        dgridViewPfgr.DeleteRow(dgridViewPfgr.FocusedRowHandle)
                    End If
                End If
            End If
            ' This runs on every path that does not exit early, including a cancelled confirmation
            ' or a Tag other than 1.
            If dgridViewPfgr.RowCount > 0 Then
                btnEditPfgr.Enabled = True
                btnDelPfgr.Enabled = True
            Else
                btnEditPfgr.Enabled = False
                btnDelPfgr.Enabled = False
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btnAddPfgr_Click for properties. It opens frmAddProperties, then refills the
    ''' PROPERTIES table the grid is bound to.
    ''' </summary>
    Private Sub btnAddPrur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPrur.Click
        Try
            If btnAddPrur.Tag = 1 Then
                Dim p As New frmAddProperties
                p.Text = strDPETitle & " - Create Property"
                p.ShowDialog()
                p.Dispose()
                fbdapprop = New FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", fbcon)
                fbdstprop.Clear()
                fbdapprop.Fill(fbdstprop, "PROPERTIES")
                fbdapprop.Dispose()
                dgridPrur.Focus()
                ' The selection is checked before MoveFirst, so the buttons are enabled only if a
                ' row was already selected after the reload.
                If dgridViewPrur.SelectedRowsCount > 0 Then
                    btnEditPrur.Enabled = True
                    btnDelPrur.Enabled = True
                End If
                dgridViewPrur.MoveFirst()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmAddProperties in edit mode for the focused property, then reloads the table.
    ''' </summary>
    Private Sub btnEditPrur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditPrur.Click
        Try
            Dim s As Short
            If btnEditPrur.Tag = 1 Then
                If dgridViewPrur.SelectedRowsCount > 0 Then
                    s = dgridViewPrur.FocusedRowHandle
                    ' The PROPERTYID is read from hidden Columns(0) and converted with CShort,
                    ' which overflows for an ID outside the Short range.
                    Dim p As New frmAddProperties(2, CShort(dgridViewPrur.GetRowCellValue(dgridViewPrur.FocusedRowHandle, dgridViewPrur.Columns(0))))
                    p.Text = strDPETitle & " - Edit Property"
                    p.ShowDialog()
                    p.Dispose()
                    fbdapprop = New FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", fbcon)
                    fbdstprop.Clear()
                    fbdapprop.Fill(fbdstprop, "PROPERTIES")
                    fbdapprop.Dispose()
                    ' Unlike the profile edit, which calls SelectRow, this restores focus to the
                    ' saved handle. It is also a position in the view rather than a particular
                    ' property.
                    dgridViewPrur.FocusedRowHandle = s
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
