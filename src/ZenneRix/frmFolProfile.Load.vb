' Builds the properties dialog for a folder, a file or a multi-row selection in the main view,
' reading names, sizes, dates and attached profiles from a Firebird database through the shared
' connection fbcon. The Load handler picks one of three layouts: a trimmed summary when more than
' one row is selected, a folder view when strTag starts with "FD", and otherwise a file view. In
' the file view a 15-character tag reads a version record and a 10-character tag reads a container
' record. For folders, createtable must run before readprofile, which fills profTable with every
' profile, and the folder's stored FOLDERPROFILE rows then tick cells in that grid. Most methods
' catch errors and show them only when Show_Error is set, while savedata also rethrows them.
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns

Imports DevExpress.Utils.Controls
Imports DevExpress.XtraEditors.Controls

Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Card
Imports System.Data.OleDb

Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm
    Private Sub frmFolProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            ' With more than one row selected in the main grid, the name, description, two tab
            ' pages and the creation and Apply controls are hidden. The remaining labels are moved
            ' up, and the location text comes from strnamepath.
            If objMain.gvActiveView.SelectedRowsCount > 1 Then
                txtName.Visible = False
                txtDescr.Visible = False
                lblName.Visible = False
                lblDescription.Visible = False
                tabctrlPref.TabPages(1).PageVisible = False
                tabctrlPref.TabPages(2).PageVisible = False

                ' Positions chain off lblDescription's Y, so the rows stack 25 pixels apart. With
                ' lblDescription at Y=100, lblType lands at 110, lblLocation at 135, lblSize at
                ' 160, and lblFileFol at 80, which is lblline1's 105 minus 25.
                lblline1.Location = New Point(8, lblDescription.Location.Y + 5)
                lblType.Location = New Point(18, lblDescription.Location.Y + 10)
                lblFile.Location = New Point(104, lblDescription.Location.Y + 10)
                lblLocation.Location = New Point(18, lblType.Location.Y + 25)
                lblLoc.Location = New Point(104, lblType.Location.Y + 25)
                lblFileFol.Location = New Point(104, lblline1.Location.Y - 25)
                lblSize.Location = New Point(18, lblLoc.Location.Y + 25)
                lblbyte.Location = New Point(104, lblLoc.Location.Y + 25)
                lblContain.Visible = False
                SETSIZE()
                lblLoc.Text = strnamepath

                lblFile.Text = "Multiple Types"
                lblline3.Visible = False
                lblline2.Visible = False
                lblCreate.Visible = False
                lblCrt.Visible = False
                ' OK takes Cancel's place and Cancel takes Apply's, closing the gap left by the
                ' hidden Apply button. OK must read Cancel's location before Cancel is moved, so
                ' these two lines cannot swap.
                btnOk.Location = btnCancel.Location
                btnCancel.Location = btnApply.Location
                btnApply.Visible = False
            ElseIf strTag.StartsWith("FD") Then
                tableName = "folderright"
                fileFolderid = strTag
                SetParentSettings()
                bolauditCheck = False
                grpFlProfile.Visible = False
                grpFdprofile.Visible = True
                ' createtable has to come before readprofile, because readprofile sets editors on
                ' the grid's Add and Default columns, which come from profTable once it is bound.
                createtable()
                readprofile()

                ' Each stored FOLDERPROFILE row is compared with every grid row by ProfileID. A
                ' match ticks Add, and it also ticks Default when DEFAULTPROFILE is "1". With 4
                ' profiles and 2 stored rows, this makes 8 comparisons and ticks two Add cells.
                Dim cmd As New FbCommand("Select FOLDERID,PROFILEID,DEFAULTPROFILE FROM FOLDERPROFILE WHERE FOLDERID = @FOLDERID", fbcon)
                cmd.Parameters.Add("@FOLDERID", strTag.Trim())
                Dim fbread1 As FbDataReader = cmd.ExecuteReader()
                While fbread1.Read()
                    For i As Integer = 0 To dgridviewprof.RowCount - 1
                        If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")) = fbread1("PROFILEID") Then
                            dgridviewprof.SetRowCellValue(i, dgridviewprof.Columns("Add"), "1")
                            If fbread1("DEFAULTPROFILE") = "1" Then dgridviewprof.SetRowCellValue(i, dgridviewprof.Columns("Default"), "1")
                        End If
                    Next
                End While

                fbread1.Close()
                cmd.Dispose()
                ' ProfileID stays in the data for matching and saving but is hidden with
                ' VisibleIndex -1. Add is hidden the same way a few lines down, which leaves
                ' Profile, Description and Default on screen.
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
                ' The FOLDERSTRUCTURE row supplies the creation date, name and description. stroid
                ' also receives the creation date.
                Dim fbcmd As New FbCommand("Select FOLDERCREATEDATE,FOLDERNAME,FOLDERDESC FROM FOLDERSTRUCTURE WHERE FOLDERID = @FOLDERID", fbcon)
                fbcmd.Parameters.Add("@FOLDERID", strTag.Trim())
                Dim fbread As FbDataReader = fbcmd.ExecuteReader()
                While fbread.Read()
                    stroid = fbread(0)
                    lblCrt.Text = fbread(0)
                    txtName.Text = fbread(1)
                    txtDescr.Text = fbread(2)
                    Me.Text = " Properties"
                End While
                fbread.Close()
                fbcmd.Dispose()
                ' FOLDERSIZE runs as a stored procedure keyed by the folder tag. Its first column
                ' is the byte total as text, and the second and third columns are shown after
                ' subtracting 2 and 1. For a result of 1024, 4 and 6, the labels read
                ' ConvertSize's text with "(1024  bytes)" and "5 Files, 2 Folders".
                fbcmd = New FbCommand("FOLDERSIZE", fbcon)
                fbcmd.CommandType = CommandType.StoredProcedure
                With fbcmd
                    .Parameters.Add("@FLID", strTag.Trim())
                    .Parameters.Add("@SIZE4", 0.0)
                    .Parameters.Add("@FDNT", 1)
                    .Parameters.Add("@FLNT", 1)
                End With
                fbread = fbcmd.ExecuteReader()
                While fbread.Read()
                    ' A total of exactly "0.00" skips ConvertSize and shows "0 bytes". The file
                    ' and folder counts are built the same way in both branches.
                    If fbread(0) = "0.00" Then
                        lblbyte.Text = "0 bytes"
                        lblFileFol.Text = (fbread(2) - 1).ToString() + " Files, " + (fbread(1) - 2).ToString() + " Folders"

                    Else
                        lblbyte.Text = ConvertSize(fbread(0)).ToString & "  (" & fbread(0).ToString & "  bytes)"
                        lblFileFol.Text = (fbread(2) - 1).ToString() + " Files, " + (fbread(1) - 2).ToString() + " Folders"


                    End If
                End While
                fbread.Close()
                fbcmd.Dispose()
                lblLoc.Text = strnamepath
                ' Only paths starting with "DR" get this handling. DR00000001 gets the first
                ' imglist2 image and a read-only name and description. Any other DR path shows the
                ' icon picker, seeded with the Icon cell of the grid's focused row when
                ' blnClickOnGrid is True, or otherwise with the tree's focused node image index.
                If strpath.StartsWith("DR") Then
                    If strpath = "DR00000001" Then
                        pictFolfil.Image = imglist2.Images(0)
                        txtName.Properties.ReadOnly = True
                        txtDescr.Properties.ReadOnly = True
                    Else
                        Dim indx As Integer
                        lblIcon.Visible = True
                        cmbIcon.Visible = True
                        imglist.Images.Clear()
                        imglist2.Images.Clear()
                        lblFolProf.Text = "Cabinet Profile"
                        If blnClickOnGrid = True Then
                            indx = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "Icon")
                            fillImageCombo(indx)
                        Else
                            indx = objMain.trvExplorer.FocusedNode.StateImageIndex
                            fillImageCombo(indx)
                        End If
                    End If
                End If
            Else
                ' Any other tag is treated as a file. The folder-content labels are removed, the
                ' version box is shown, and Modified and Accessed rows are built in code below the
                ' Created row.
                Dim objDolphinIcon As New clsGetIcon
                tabpageGen.Controls.Remove(lblFileFol)
                tabpageGen.Controls.Remove(lblContain)
                lblline2.Location = New Point(8, lblSize.Location.Y)
                ' The Size and Created rows move up under Location. lblline2 takes lblSize's old Y
                ' before lblSize moves, so the order of these two assignments matters.
                lblSize.Location = New Point(18, lblLoc.Location.Y + 25)
                lblbyte.Location = New Point(lblLoc.Location.X, lblLoc.Location.Y + 25)
                lblCreate.Location = New Point(18, lblline2.Location.Y + 5)
                lblCrt.Location = New Point(lblLoc.Location.X, lblline2.Location.Y + 5)
                txtVer.Visible = True
                lblVersion.Visible = True
                Dim lblcrMod As New Label
                lblcrMod.Text = "Modified:"
                lblcrMod.Font = New System.Drawing.Font("Tahoma", 10.0!)
                lblcrMod.Size = New System.Drawing.Size(84, 17)

                ' The new rows stack 25 pixels apart. With lblCrt at Y=200, Modified sits at 225,
                ' Accessed at 250 and lblline3 at 275.
                lblcrMod.Location = New Point(18, lblCrt.Location.Y + 25)
                tabpageGen.Controls.Add(lblcrMod)
                lblmod.Font = New System.Drawing.Font("Tahoma", 10.0!)
                lblmod.Size = New System.Drawing.Size(296, 17)
                lblmod.Location = New Point(lblLoc.Location.X, lblCrt.Location.Y + 25)
                tabpageGen.Controls.Add(lblmod)


                Dim lblacdAcd As New Label
                lblacdAcd.Text = "Accessed:"
                lblacdAcd.Font = New System.Drawing.Font("Tahoma", 10.0!)
                lblacdAcd.Size = New System.Drawing.Size(84, 17)
                lblacdAcd.Location = New Point(18, lblmod.Location.Y + 25)
                tabpageGen.Controls.Add(lblacdAcd)
                lblacd.Font = New System.Drawing.Font("Tahoma", 10.0!)
                lblacd.Size = New System.Drawing.Size(296, 17)
                lblacd.Location = New Point(lblLoc.Location.X, lblmod.Location.Y + 25)


                lblline3.Location = New Point(8, lblacd.Location.Y + 25)

                tabpageGen.Controls.Add(lblacd)
                lblCrt.Location = New Point(lblCrt.Location.X, lblCrt.Location.Y)
                ' tableName and fileFolderid are set for files before SetParentSettings, as in the
                ' folder branch but with "fileright".
                tableName = "fileright"
                fileFolderid = strTag
                SetParentSettings()
                ' The name is split at its last dot. For "report.v2.pdf", strext becomes ".pdf"
                ' and the name box shows "report.v2", with the type text and icon looked up from
                ' ".pdf". A name with no dot shows in full, with type "File" and a fixed icon key.
                If InStr(strflname, ".") > 0 Then
                    strext = strflname.Substring(strflname.LastIndexOf("."))
                    txtName.Text = strflname.Substring(0, strflname.LastIndexOf("."))
                    lblFile.Text = GetExtensionInfo(strflname.Substring(strflname.LastIndexOf(".")))
                    pictFolfil.Image = objDolphinIcon.GetDefaultIcon(strflname.Substring(strflname.LastIndexOf(".")), IconType.select_file, False).ToBitmap()
                Else
                    txtName.Text = strflname
                    lblFile.Text = "File"
                    pictFolfil.Image = objDolphinIcon.GetDefaultIcon("Dirgh", IconType.select_file, False).ToBitmap()
                End If
                Me.Text = " Properties"

                GetProfile()

                GridViewProp.FocusedRowHandle = -99999

                ' CONTAINER supplies the description and version note. Appending "" turns a null
                ' VERSIONNOTE into an empty string before it is assigned.
                Dim fbcmd2 As New FbCommand("Select FILEID,FILEDESC,VERSIONNOTE FROM CONTAINER WHERE FILEID = @FILEID", fbcon)
                fbcmd2.Parameters.Add("@FILEID", strTag.Trim())
                Dim fbread2 As FbDataReader = fbcmd2.ExecuteReader()
                While fbread2.Read()
                    txtDescr.Text = fbread2("FILEDESC")
                    txtVer.Text = fbread2("VERSIONNOTE") & ""
                End While
                fbread2.Close()
                cmbtemp2 = New RepositoryItemComboBox
                btnOk.Enabled = True
                ' A 15-character tag is a version. Its fileversion row is joined to the container
                ' whose FILEID equals the first 10 characters of the version id, giving the file
                ' name, creation date, size and note. A 10-character tag reads the container row
                ' directly, which also supplies the modified and accessed dates. Tags of any other
                ' length leave these labels as they were.
                If strTag.Trim().Length = 15 Then
                    fbcmd2 = New FbCommand("Select fileversion.fileid,Container.filename, fileversion.filesize,fileversion.versionnote,fileversion.FileCreateDate  from fileversion,CONTAINER  where  container.Fileid = substrlen(fileversion.fileid,1,10) AND fileversion.fileid = @FILEID", fbcon)
                    fbcmd2.Parameters.Add("@FILEID", strTag.Trim())
                    fbread2 = fbcmd2.ExecuteReader()
                    While fbread2.Read()
                        strFName = fbread2("Filename")
                        lblCrt.Text = fbread2("FILECREATEDATE")
                        lblbyte.Text = ConvertSize(fbread2("FILESIZE")).ToString & "  (" & fbread2("FILESIZE").ToString & "  bytes)"
                        txtVer.Text = fbread2("VERSIONNOTE") & ""

                    End While
                    fbread2.Close()
                    fbcmd2.Dispose()
                ElseIf strTag.Trim().Length = 10 Then
                    fbcmd2 = New FbCommand("Select * FROM CONTAINER  WHERE (FILEID = @FILEID)", fbcon)
                    fbcmd2.Parameters.Add("@FILEID", strTag.Trim())
                    fbread2 = fbcmd2.ExecuteReader()
                    While fbread2.Read()

                        strFName = fbread2("Filename")
                        lblCrt.Text = fbread2("FILECREATEDDATE")
                        lblmod.Text = fbread2("FILEMODIFIEDDATE")
                        lblacd.Text = fbread2("FILEACCESSEDDATE")
                        lblbyte.Text = ConvertSize(fbread2("FILESIZE")).ToString & "  (" & fbread2("FILESIZE").ToString & "  bytes)"

                    End While
                    fbread2.Close()
                    fbcmd2.Dispose()
                End If
                lblLoc.Text = strnamepath

                chkSubsettings.Enabled = False

            End If
            ' Every path ends here. The first tab is shown and Apply starts disabled, so OK closes
            ' the form directly unless Apply is enabled later.
            tabctrlPref.SelectedTabPageIndex = 0
            btnApply.Enabled = False


            ' This check runs after every branch. A 15-character tag gets read-only fields, no
            ' profile or audit tabs, and " - Version file" appended to the title.
            If strTag.ToString().Length = 15 Then
                tabpageProfile.PageVisible = False
                tabpageAudit.PageVisible = False
                txtName.Properties.ReadOnly = True
                txtDescr.Properties.ReadOnly = True
                txtVer.Properties.ReadOnly = True
                Me.Text = Me.Text + " - Version file"
            End If

        Catch Excep As Exception
            ' A failure stops the rest of loading, but the form still opens with whatever was
            ' filled in before the exception.
            If Show_Error Then
                MessageBox.Show(Excep.ToString)
            End If
        End Try
    End Sub
    Private Sub dgridviewprof_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridviewprof.Click

    End Sub
    ''' <summary>
    ''' While Apply is enabled, btnApply_Click runs first. If that leaves bolprof or blnExit True,
    ''' the flag is reset and the form stays open, so the next OK press starts from a clear flag.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            If btnApply.Enabled = True Then
                btnApply_Click(sender, e)
                If bolprof = True Then
                    bolprof = False
                    Exit Sub
                End If
                If blnExit = True Then
                    blnExit = False
                    Exit Sub
                End If
            End If
            ' The form is not closed while the wait cursor is showing.
            If Me.Cursor Is Cursors.WaitCursor Then Exit Sub
            Me.Close()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds profTable with five columns in the fixed order Add, ProfileID, Profile Name,
    ''' Description, Default, and binds it to dgridProfile. readprofile fills rows by position 0 to
    ''' 4, so this order must match it. Running this twice on the same table would fail on the
    ''' duplicate column names, and that error would be caught and shown here.
    ''' </summary>
    Private Sub createtable()
        Try
            'Create a new Datacolumn
            profCol = New DataColumn()
            'Type of the Datacolumn
            profCol.DataType = Type.GetType("System.String")
            'Name of the Datacolumn
            profCol.ColumnName = "Add"
            'Add the Datacolumn to the Datatable
            profTable.Columns.Add(profCol)

            'Create a new Datacolumn
            profCol = New DataColumn()
            'Type of the Datacolumn
            profCol.DataType = Type.GetType("System.Int32")
            'Name of the Datacolumn
            profCol.ColumnName = "ProfileID"
            'Add the Datacolumn to the Datatable
            profTable.Columns.Add(profCol)

            'Create a new Datacolumn
            profCol = New DataColumn()
            'Type of the Datacolumn
            profCol.DataType = Type.GetType("System.String")
            'Name of the Datacolumn
            profCol.ColumnName = "Profile Name"
            'Add the Datacolumn to the Datatable
            profTable.Columns.Add(profCol)

            'Create a new Datacolumn
            profCol = New DataColumn()
            'Type of the Datacolumn
            profCol.DataType = Type.GetType("System.String")
            'Name of the Datacolumn
            profCol.ColumnName = "Description"
            'Add the Datacolumn to the Datatable
            profTable.Columns.Add(profCol)

            'Create a new Datacolumn
            profCol = New DataColumn()
            'Type of the Datacolumn
            profCol.DataType = Type.GetType("System.String")
            'Name of the Datacolumn
            profCol.ColumnName = "Default"
            'Add the Datacolumn to the Datatable
            profTable.Columns.Add(profCol)


            'Bind the Datatable to the Grid Control
            dgridProfile.DataSource = profTable
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub readprofile()
        Try
            Dim cmd As New FbCommand("Select profileid,profilename,profiledesc from profile", fbcon)
            ' The Add and Default editors store the strings "1" and "0" rather than Booleans, so
            ' the string comparisons in the Load handler, NoDefaultChosen and savedata work. A
            ' DBNull cell shows greyed.
            chkreqfield = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()


            chkreqfield.NullStyle = StyleIndeterminate.Grayed
            Me.dgridProfile.RepositoryItems.Add(chkreqfield)
            dgridviewprof.Columns("Add").ColumnEdit = chkreqfield
            chkreqfield.ValueChecked = "1"
            chkreqfield.ValueUnchecked = "0"
            chkreqfield.ValueGrayed = DBNull.Value

            ' Default is placed at visible position 4, after the other columns.
            dgridviewprof.Columns("Default").VisibleIndex = 4
            deffield = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
            deffield.NullStyle = StyleIndeterminate.Grayed
            deffield.CheckStyle = -1
            Me.dgridProfile.RepositoryItems.Add(deffield)
            dgridviewprof.Columns("Default").ColumnEdit = deffield
            deffield.ValueChecked = "1"
            deffield.ValueUnchecked = "0"
            deffield.ValueGrayed = DBNull.Value

            Dim fbread As FbDataReader = cmd.ExecuteReader()


            ' Every profile gets a row with Add and Default set to "0". The Load handler then
            ' ticks the profiles already stored for this folder.
            While fbread.Read
                myDataRow = profTable.NewRow
                myDataRow(0) = "0"
                myDataRow(1) = fbread("PROFILEID")
                myDataRow(2) = fbread("PROFILENAME")
                myDataRow(3) = fbread("PROFILEDESC")
                myDataRow(4) = "0"
                profTable.Rows.Add(myDataRow)
            End While
            fbread.Close()
            cmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns False as soon as any row has Default "1". Otherwise, when the grid has rows, it
    ''' returns True at the first row with Add "1", and False if no row is added. For example, three
    ''' rows with the second added give True, but if that row is also Default the result is False.
    ''' With no rows, or after a caught error, no Return runs and the result is False, the Boolean
    ''' default.
    ''' </summary>
    Private Function NoDefaultChosen() As Boolean
        Try
            Dim selected As Short
            Dim i, defCount As Short
            For i = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Default")) = "1" Then
                    Return False
                End If
                selected = selected + 1
            Next
            If selected > 0 Then
                For i = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Add")) = "1" Then
                        Return True
                    End If
                    defCount = defCount + 1
                Next
            End If
            If defCount > 0 Then
                Return False
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' One NEWFOLDERPROFILE call is made per row whose Add cell is "1", passing the folder tag, the
    ''' profile id and "1" or "0" for Default. Rows not marked as added send nothing. The command is
    ''' created on myTrans, and nothing here commits it; an error is passed on to the caller.
    ''' </summary>
    Private Sub savedata()
        Try
            Dim cmd As FbCommand
            cmd = New FbCommand("NEWFOLDERPROFILE", fbcon, myTrans)

            Dim i As Integer
            For i = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Add")) = "1" Then

                    With cmd
                        ' The same command object is reused for every ticked row, so its
                        ' parameters are cleared first. Without this, @FLID, @PFID and @DFID would
                        ' be added again on top of the previous row's values.
                        .Parameters.Clear()
                        .CommandType = CommandType.StoredProcedure
                        .Connection = fbcon
                        .Parameters.Add("@FLID", strTag)
                        ' The ProfileID value is passed as read from the hidden grid column, which
                        ' holds the PROFILEID loaded by readprofile.
                        .Parameters.Add("@PFID", dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")))
                        If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Default")) = "1" Then
                            .Parameters.Add("@DFID", "1")
                        Else
                            .Parameters.Add("@DFID", "0")
                        End If
                        .ExecuteNonQuery()
                    End With
                End If

            Next

            cmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' The caller's save stops and its transaction is rolled back.
            Throw
        End Try
    End Sub
End Class
