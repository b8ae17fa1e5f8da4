' Shows the version history of one stored file in a grid and lets the user open, export, copy,
' delete or restore versions and edit their notes. fill_data loads the fileversion rows whose
' first ten id characters match the container id. It then appends a row for the current container
' file, numbered one above the highest stored version. Every action reads the focused or selected
' grid rows by column position or name. The current row is recognised by its ten-character id or
' by a version equal to maxVerNo, and the checkout flag read on load decides which actions stay
' enabled.
Imports System.IO
Imports System.Drawing.Imaging
Imports FirebirdSql.Data.Firebird
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Registrator
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Public Class frmVersionviewer
    ''' <summary>
    ''' Container id of the file being viewed; stored version ids begin with these same characters,
    ''' so queries match on substring(fileid from 1 for 10).
    ''' </summary>
    Dim fileid As String
    ''' <summary>
    ''' Path of the current file relative to strMainPath, without its extension; the folder part up
    ''' to the last backslash is also where the stored version files are looked up.
    ''' </summary>
    Dim Filepath As String
    ''' <summary>
    ''' Public and only read here, as the fileDesc of the row that SetasCurrent hands to the file
    ''' server.
    ''' </summary>
    Public strDesc As String
    ''' <summary>
    ''' Overwritten in SetasCurrent with the container's creation date before it serves as both the
    ''' new version's date and the row's CREATEDDATE.
    ''' </summary>
    Public dtCdate As Date
    Private dtTable As DataTable
    Dim sqlStr As String
    Dim myCmd As FbCommand
    Dim dsVersion As DataSet
    ''' <summary>
    ''' IDX stays -1 in this form; fill_data resets nidx to it after each row, so the icon lookup
    ''' runs again for every row.
    ''' </summary>
    Dim IDX As Integer = -1
    Dim nidx As Integer = -1
    Dim frmScroll As frmProgress
    ''' <summary>
    ''' Checkout flag of the container row, set once on load: "0" allows delete and set-as-current,
    ''' while "1" blocks them and sends opening of the current row to the checkout folder.
    ''' </summary>
    Dim chkOutflag As Char = "0"
    Dim renfoccell As Int16
    Dim strcolname As String
    Dim dlgResult As Int16
    Dim VerFileid As String
    Dim clsFS As clsFileServer
    Dim strPath As String
    Dim ext As String
    Dim myArray(2) As Object
    Dim iRowno As Integer
    ''' <summary>
    ''' Highest stored version plus one; the appended current-file row carries this number, which is
    ''' how the handlers tell that row apart.
    ''' </summary>
    Dim maxVerNo As Integer
    ''' <summary>
    ''' Set by gvVersion_MouseUp: true only when the last click hit a row cell or row indicator, so
    ''' double-clicks elsewhere open nothing.
    ''' </summary>
    Dim bolDblClick As Boolean
    ''' <summary>
    ''' Once true, gdVersion_KeyUp ignores Enter; Delete_Data sets it and no method here sets it
    ''' back.
    ''' </summary>
    Dim bolDelete As Boolean = False
    ''' <summary>
    ''' Set when note editing starts so that the Enter queued by blnEditVersion_ItemClick is
    ''' consumed by gdVersion_KeyUp rather than opening the file.
    ''' </summary>
    Dim blnEditflag As Boolean
    Dim oldVerNotes As String

    ''' <summary>
    ''' Takes the container id and the relative path without extension; Load queries by the id and
    ''' every file path is built from the path, and an empty id leaves the grid unfilled with all
    ''' actions disabled.
    ''' </summary>
    Public Sub New(ByVal Fid As String, ByVal path As String)
        MyBase.New()

        fileid = Fid
        Filepath = path
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts with every action disabled and enables them only after the grid is filled and the
    ''' checkout flag is read.
    ''' </summary>
    Private Sub frmVersionviewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            iRowno = objMain.gvActiveView.FocusedRowHandle
            btnDelete.Enabled = False
            btnOk.Enabled = False
            mi_Delete.Enabled = False
            mi_setascurrent.Enabled = False
            If fileid.Length > 0 Then
                fill_data()

                ' ExecuteScalar returns the flag of the first matching container row; "0" enables
                ' all four actions and "1" disables them.
                sqlStr = "select checkoutflg from container where  substring(fileid from 1 for 10) = @fileid"
                myCmd = New FbCommand(sqlStr, fbcon)
                myCmd.Parameters.Add("@fileid", fileid)
                chkOutflag = CChar(myCmd.ExecuteScalar)
                If chkOutflag = "0" Then
                    btnOk.Enabled = True
                    mi_Delete.Enabled = True
                    btnDelete.Enabled = True
                    mi_setascurrent.Enabled = True
                ElseIf chkOutflag = "1" Then
                    btnDelete.Enabled = False
                    btnOk.Enabled = False
                    mi_Delete.Enabled = False
                    mi_setascurrent.Enabled = False
                End If
                ' With no rows there is nothing to act on.
                If gvVersion.RowCount <= 0 Then
                    btnDelete.Enabled = False
                    btnOk.Enabled = False
                    mi_Delete.Enabled = False
                    mi_setascurrent.Enabled = False
                End If
                ' A single row is the current file alone, with no stored version to restore or
                ' delete. Any other count turns the two buttons back on, and a flag of "1" then
                ' turns them and the menu items off again.
                If gvVersion.RowCount = 1 Then
                    btnOk.Enabled = False
                    btnDelete.Enabled = False
                Else
                    btnOk.Enabled = True
                    btnDelete.Enabled = True
                    If chkOutflag = "1" Then
                        btnDelete.Enabled = False
                        btnOk.Enabled = False
                        mi_Delete.Enabled = False
                        mi_setascurrent.Enabled = False
                    End If
                End If

                btnCancel.Focus()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            SetasCurrent()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Restores the focused version as the current file inside one Firebird transaction. The
    ''' current file is recorded as a new version and renamed to that version's id, and the chosen
    ''' version file is copied onto the current path. The container row then takes the version's
    ''' size and the notes typed in a dialog. Only an accepted dialog commits; failures inside the
    ''' transaction roll back, and the Finally block disposes it.
    ''' </summary>
    Private Sub SetasCurrent()
        Dim myTrans As FbTransaction
        Dim filesize As String
        Dim dblfilesize As Double
        Dim strVernotes As String
        Dim myVFileobj As clsFileVersion
        Dim frmNotes As frmSaveSearch
        Dim Cursr As Cursor
        Dim rdr1 As FbDataReader
        Dim drFile As DataRow
        Dim ds As DataSet
        Dim strFileMaxVer As String

        Dim arr(4) As String
        If gvVersion.RowCount <= 0 Then
            Exit Sub
        End If
        ' Column 1 holds the file name and column 0 the id; only the last extension is kept, so
        ' "plan.v2.dwg" gives ".dwg" and a name without a dot gives an empty extension.
        ext = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))
        VerFileid = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(0))
        strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
        If InStr(ext, ".") > 0 Then
            ext = ext.Substring(ext.LastIndexOf("."))
        Else
            ext = ""
        End If

        ' A ten-character id is the current file's own row, which is already current.
        If VerFileid.Length = 10 Then
            Exit Sub
        End If
        ' Absolute path of the version file: strMainPath, a backslash, the folder of Filepath, the
        ' version id and the extension.
        arr(0) = strMainPath
        arr(1) = "\"
        arr(2) = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
        arr(3) = VerFileid
        arr(4) = ext
        If Not File.Exists(arr(0) + arr(1) + arr(2) + arr(3) + arr(4)) Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim fileNum As Integer
        Try

            ' Opening the current file with LockRead fails while another process holds it; in that
            ' case nothing is changed and a message is shown.
            fileNum = FreeFile()
            FileOpen(FreeFile(), strMainPath & "\" & Filepath & ext, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
            FileClose(fileNum)
        Catch XCp As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A190"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            ' Change the cursor to an hour glass:
            Cursr = Cursor.Current
            Me.Cursor = Cursors.WaitCursor
            ' Re-reads the same two cells by column name; the values match those above because
            ' both come from the focused row.
            ext = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILENAME"))
            VerFileid = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID"))
            strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
            If InStr(ext, ".") > 0 Then
                ext = ext.Substring(ext.LastIndexOf("."))
            Else
                ext = ""
            End If
            myVFileobj = New clsFileVersion


            ' Takes the current file's size, notes and creation date from the container row so
            ' addVersion can store them; if no row is read they keep their defaults.
            myCmd = New FbCommand("select filesize,versionnote,filecreateddate from container where fileid=@fileid", fbcon)
            myCmd.Parameters.Add("@fileid", fileid)
            rdr1 = myCmd.ExecuteReader()
            If rdr1.Read Then
                dblfilesize = CDbl(rdr1.Item(0))
                strVernotes = CStr(rdr1.Item(1))
                dtCdate = rdr1.Item(2)
            End If
            rdr1.Close()

            myTrans = fbcon.BeginTransaction
            ' Records the current file (name after the last backslash, folder plus name, size as
            ' an integer, date and notes) as a version within myTrans, so any later rollback drops
            ' this entry too.
            myVFileobj.addVersion(Filepath.Substring(Filepath.LastIndexOf("\") + 1), strPath + Filepath.Substring(Filepath.LastIndexOf("\") + 1), CInt(dblfilesize), dtCdate, strVernotes, myTrans, True)

            clsFS = New clsFileServer


            Try
                ds = myDataset()
                ' Row describing the file for clsFileServer: the selected version's name and notes
                ' with the original creation date, and the server's date as modified and accessed
                ' dates, all formatted MM/dd/yyyy.
                drFile = ds.Tables("Container").NewRow
                drFile(ds.Tables("Container").Columns("fileid")) = fileid
                drFile(ds.Tables("Container").Columns("filename")) = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))
                drFile(ds.Tables("Container").Columns("fileDesc")) = strDesc
                drFile(ds.Tables("Container").Columns("versionNotes")) = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSIONNOTE"))
                drFile(ds.Tables("Container").Columns("CREATEDDATE")) = Format(dtCdate, ("MM/dd/yyyy"))
                drFile(ds.Tables("Container").Columns("MODIFIEDDATE")) = Format(GetServerDateTime(myTrans), ("MM/dd/yyyy"))
                drFile(ds.Tables("Container").Columns("ACCESSEDDATE")) = Format(GetServerDateTime(myTrans), ("MM/dd/yyyy"))


                ' The current file is first renamed to the id returned by MaxVerNo, which frees
                ' its path for the copy below; if either file step fails the database work is
                ' rolled back.
                strFileMaxVer = myVFileobj.MaxVerNo
                If Not clsFS.DoAction(clsFileServer.Action.Rename, Filepath & ext, Filepath.Substring(0, Filepath.LastIndexOf("\") + 1) & strFileMaxVer & ext, drFile) Then
                    myTrans.Rollback()
                    myTrans.Dispose()
                    Me.Cursor = Cursr
                    Exit Sub
                End If

                clsFS.strVersionNote = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSIONNOTE"))
                ' Copies the chosen version file onto the current path, so the version file itself
                ' stays in place under its own id.
                If Not clsFS.DoAction(clsFileServer.Action.Copy, Filepath.Substring(0, Filepath.LastIndexOf("\") + 1) & VerFileid & ext, Filepath & ext, drFile) Then
                    myTrans.Rollback()
                    myTrans.Dispose()
                    Me.Cursor = Cursr
                    Exit Sub
                End If

            Catch ex As Exception
                If Show_Error = True Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(ex.ToString)
                End If
                ' The restore stops here; the outer handler rolls the transaction back.
                Throw
            End Try
            'Send the selected version into version table and delete from Fileversion table.
            myCmd = New FbCommand("select filesize from fileversion where fileid=@fileid", fbcon, myTrans)
            ' The restored version's stored size becomes the container's filesize.
            myCmd.Parameters.Add("@fileid", VerFileid)
            filesize = CStr(myCmd.ExecuteScalar)
            ' Reuses the save-search dialog as a notes prompt. OK moves to SimpleButton2's left
            ' edge, and SimpleButton2 takes OK's width at that same position. BringToFront puts OK
            ' on top, OK answers Enter and SimpleButton2 answers Escape, and input is capped at
            ' 250 characters.
            frmNotes = New frmSaveSearch(1)
            frmNotes.Text = "New version notes"
            frmNotes.CancelButton = frmNotes.SimpleButton2
            frmNotes.lblMesg.Text = "Please enter notes for this version:"
            frmNotes.btnOK.Left = frmNotes.SimpleButton2.Left
            frmNotes.SimpleButton2.Width = frmNotes.btnOK.Width
            frmNotes.SimpleButton2.Left = frmNotes.btnOK.Left
            frmNotes.btnOK.BringToFront()
            frmNotes.btnOK.DialogResult = DialogResult.OK
            frmNotes.AcceptButton = frmNotes.btnOK
            frmNotes.tbxSavesearch.Properties.MaxLength = 250
            frmNotes.tbxSavesearch.Focus()
            ' Cancelling returns without Commit and the Finally block disposes the transaction.
            ' The rename and copy have already run, so the current file takes its own name back.
            If frmNotes.ShowDialog() = DialogResult.Cancel Then
                clsFS.DoAction(clsFileServer.Action.Rename, strPath & strFileMaxVer & ext, Filepath & ext, drFile)
                Me.Cursor = Cursr
                Exit Sub
            Else

                ' Notes over 250 characters roll the transaction back and stop.
                If frmNotes.tbxSavesearch.Text.Length > 250 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(("Version notes should be less then 250 characters!"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    myTrans.Rollback()
                    Me.Cursor = Cursr
                    frmNotes.Dispose()
                    Exit Sub
                End If
                ' The three dates are set to the server time read through myTrans and written into
                ' the statement text; size, notes and id go in as parameters.
                sqlStr = "update container set filesize=@filesize,filecreateddate = '" + Format(GetServerDateTime(myTrans), ("MM/dd/yyyy H:mm:ss")) & "',"
                sqlStr = sqlStr + "filemodifieddate = '" + Format(GetServerDateTime(myTrans), ("MM/dd/yyyy H:mm:ss")) & "',fileaccesseddate='" + Format(GetServerDateTime(myTrans), ("MM/dd/yyyy H:mm:ss")) & "',versionnote =@versionnote where fileid=@fileid"
                myCmd = New FbCommand(sqlStr, fbcon, myTrans)
                myCmd.Parameters.Add("@filesize", filesize)
                myCmd.Parameters.Add("@versionnote", frmNotes.tbxSavesearch.Text)
                myCmd.Parameters.Add("@fileid", fileid)
                myCmd.ExecuteNonQuery()
                frmNotes.Dispose()
                ' The audit entry is written in the same transaction, so it is committed together
                ' with the container update; after the commit the main window's tab page and this
                ' grid are reloaded.
                AddEvent(fileid, AuditEvent.Version, myTrans, False)
                myTrans.Commit()
                objMain.FillTabPage()
                Me.Cursor = Cursr
                fill_data()

            End If
        Catch ex As Exception
            ' Failures after the transaction began land here, including one rethrown from the
            ' file-server block, and the database work is rolled back.
            myTrans.Rollback()
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            myTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused row's file. The test reads as (checked out and a stored version) or not
    ''' checked out, because And binds tighter than Or. Only the current row of a checked-out file
    ''' falls to the Else branch, which opens the checked-out copy instead.
    ''' </summary>
    Private Sub gvVersion_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvVersion.DoubleClick
        Dim myfrm As frmPreviewPdf
        Dim cmdThumb As FbCommand
        Dim dthumb As Object
        Try
            If bolDblClick = True Then
                If gvVersion.RowCount <= 0 Then
                    Exit Sub
                End If
                ext = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))
                VerFileid = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(0))
                strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
                If InStr(ext, ".") > 0 Then
                    ext = ext.Substring(ext.LastIndexOf("."))
                Else
                    ext = ""
                End If
                If chkOutflag = "1" And VerFileid.Length > 10 Or chkOutflag = "0" Then
                    ' Stored files sit at strMainPath, the folder of Filepath, then the row's id
                    ' and extension; the file is marked ReadOnly before it is opened, so an
                    ' application cannot save over it.
                    If File.Exists(strMainPath + "\" + strPath + VerFileid + ext) Then
                        If InStr(ext, ".") Then

                            File.SetAttributes(strMainPath + "\" + strPath + VerFileid + ext, FileAttributes.ReadOnly)
                            ' For a root node tagged "SV", the file is downloaded to the Melranex
                            ' temp folder and opened from there.
                            If objMain.trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                                clsFS = New clsFileServer
                                clsFS.blnAskOWMsg = False
                                ' The file is downloaded to a temp subfolder with blnAskOWMsg off,
                                ' and the local copy is opened only if it exists afterwards.
                                If clsFS.DoAction(clsFileServer.Action.Download, strPath & VerFileid & ext, Path.GetTempPath + "Melranex\" & VerFileid & ext, Nothing) Then
                                    If File.Exists(Path.GetTempPath + "Melranex\" & VerFileid & ext) Then
                                        ' A thumbnail on the container row, looked up by the first
                                        ' ten id characters so all versions of a file share it,
                                        ' together with useDVPDFView selects the built-in preview
                                        ' form; otherwise the shell opens the file.
                                        cmdThumb = New FbCommand("select thumbnail from container where fileid=@fileid", fbcon)
                                        cmdThumb.Parameters.Add("@fileid", VerFileid.Substring(0, 10))
                                        dthumb = cmdThumb.ExecuteScalar
                                        cmdThumb.Dispose()
                                        If useDVPDFView And dthumb IsNot DBNull.Value Then
                                            Try

                                                ' Preview errors are ignored and the form is
                                                ' disposed either way.
                                                myfrm = New frmPreviewPdf(Path.GetTempPath + "Melranex\" & VerFileid & ext, 0, True, False, True)
                                                myfrm.ShowDialog()
                                            Catch ex As Exception

                                            Finally
                                                myfrm.Dispose()
                                            End Try
                                        Else
                                            ' The temp copy is marked read-only like the stored
                                            ' file.
                                            File.SetAttributes(Path.GetTempPath + "Melranex\" & VerFileid & ext, FileAttributes.ReadOnly)
                                            Try
                                                System.Diagnostics.Process.Start(Path.GetTempPath + "Melranex\" & VerFileid & ext)
                                            Catch ex As Exception
                                                ' If the shell cannot start the temp copy, the
                                                ' Windows Open With dialog is shown for it, and
                                                ' Shell waits for it to close.
                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & System.IO.Path.GetTempPath & "Melranex\" & VerFileid & ext, AppWinStyle.NormalFocus, True)
                                            End Try
                                        End If
                                    Else
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                End If
                                clsFS = Nothing
                            Else
                                Try
                                    cmdThumb = New FbCommand("select thumbnail from container where fileid=@fileid", fbcon)
                                    cmdThumb.Parameters.Add("@fileid", VerFileid.Substring(0, 10))
                                    dthumb = cmdThumb.ExecuteScalar
                                    cmdThumb.Dispose()
                                    If useDVPDFView And dthumb IsNot DBNull.Value Then
                                        myfrm = New frmPreviewPdf(strMainPath + "\" + strPath + VerFileid + ext, 0, True, False, True)
                                        myfrm.ShowDialog()
                                        myfrm.Dispose()
                                    Else
                                        System.Diagnostics.Process.Start(strMainPath + "\" + strPath + VerFileid + ext)
                                    End If

                                Catch ex As Exception
                                    ' Only this exact message text (Mono's: "Access denied") leads to
                                    ' the Open With dialog; other exceptions are dropped.
                                    If ex.Message = "No application is associated with the specified file for this operation" OrElse ex.Message = "Access denied" Then
                                        Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath + "\" + strPath + VerFileid + ext, AppWinStyle.NormalFocus, True)
                                    End If
                                Finally

                                End Try
                            End If
                        Else
                            ' Without an extension there is no association to use, so Open With is
                            ' shown directly.
                            File.SetAttributes(strMainPath + "\" + strPath + VerFileid, FileAttributes.ReadOnly)
                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath + "\" + strPath + VerFileid, AppWinStyle.NormalFocus, True)
                        End If
                        ' Only opening the current row writes a View audit event.
                        If VerFileid.Length = 10 Then
                            AddEvent(VerFileid, AuditEvent.View, Nothing, False)
                        End If
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Else
                    Dim strxmlpath As String
                    ' CheckoutPath comes from configuration, and the second '>'-separated part of
                    ' GetPath's result is taken as the path under it; a result "a>b>c" would use
                    ' "b".
                    strxmlpath = getXml("CheckoutPath")
                    Dim arrPath As System.Array
                    arrPath = Split(GetPath(VerFileid, gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1)), 0, Nothing), ">")
                    If File.Exists(strxmlpath & "\" & arrPath(1)) Then
                        If InStr(ext, ".") Then
                            Try
                                System.Diagnostics.Process.Start(strxmlpath & "\" & arrPath(1))
                            Catch ex As Exception
                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strxmlpath & "\" & arrPath(1), AppWinStyle.NormalFocus, True)
                            End Try
                        Else
                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strxmlpath & "\" & arrPath(1), AppWinStyle.NormalFocus, True)
                        End If
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show((Message("A181")) & vbCrLf & Message("A182"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' When the grid ends up with one row, only the current file is left, so both buttons go off.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Delete_Data()
            If gvVersion.RowCount = 1 Then
                btnOk.Enabled = False
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Rebuilds dsVersion and all grid columns on every call and leaves btnOk, btnDelete and both
    ''' menu items disabled; callers decide afterwards what to enable.
    ''' </summary>
    Private Sub fill_data()
        Dim newrow As DataRow
        Dim myDataRdr As FbDataReader
        Dim clmimage As System.Data.DataColumn
        Dim ext As String
        Dim lookupimages As clsGetIcon
        Dim myDataAdapter As FbDataAdapter
        Dim extension As String
        Dim i As Integer
        Try
            maxVerNo = 0
            dsVersion = New DataSet
            ' clear columns from grid view
            gvVersion.Columns.Clear()
            '
            myDataAdapter = New FbDataAdapter
            btnOk.Enabled = False
            mi_setascurrent.Enabled = False
            btnDelete.Enabled = False
            mi_Delete.Enabled = False
            ' Sizes are shown in whole kilobytes, truncated, and anything under 1 KB, zero
            ' included, shows as 1 KB: 500 bytes gives "1 KB" and 5000 bytes gives "4 KB". Each
            ' stored version row also carries the container's size and note.
            sqlStr = "select fv.fileid,fc.filename,CASE fc.FILESIZE WHEN 0 THEN 1 ELSE case cast((fc.FILESIZE/1024) as integer) when 0 then 1 else cast((fc.FILESIZE/1024) as integer) end  end  || ' KB'Currentsize,CASE fv.FILESIZE WHEN 0 THEN 1 ELSE case cast((fv.FILESIZE/1024) as integer) when 0 then 1 else cast((fv.FILESIZE/1024) as integer) end  end || ' KB' filesize1,fv.filecreatedate,fv.version,fv.versionnote,fc.versionnote from fileversion fv,container fc where  substring(fv.fileid from 1 for 10)=fc.fileid and  substring(fv.fileid from 1 for 10) = @fileid"
            myDataAdapter = New FbDataAdapter(sqlStr, fbcon)
            myDataAdapter.SelectCommand.Parameters.Add("@fileid", fileid)
            myDataAdapter.Fill(dsVersion, "Details")
            Try
                ' With no stored versions max returns null and CInt fails. The exception is
                ' ignored and maxVerNo stays at its reset 0, so Finally makes it 1, while stored
                ' versions 1 to 3 give 4.
                myCmd = New FbCommand("select max(version) from fileversion where substring(fileid from 1 for 10) = @fileid", fbcon)
                myCmd.Parameters.Add("@fileid", fileid)
                maxVerNo = CInt(myCmd.ExecuteScalar)
            Catch ex As Exception

            Finally
                maxVerNo = maxVerNo + 1 ' for handling the condition if document is deleted
            End Try
            ' If the container row is missing, Read returns false, the field access throws, and
            ' fill_data returns before the grid is bound to the new data.
            myCmd = New FbCommand("select fc.fileid,fc.filename,CASE fc.FILESIZE WHEN 0 THEN 1 ELSE case cast((fc.FILESIZE/1024) as integer) when 0 then 1 else cast((fc.FILESIZE/1024) as integer) end  end || ' KB' Currentsize,fc.filecreateddate,fc.versionnote from container fc where fc.fileid = @fileid", fbcon)
            myCmd.Parameters.Add("@fileid", fileid)
            myDataRdr = myCmd.ExecuteReader
            myDataRdr.Read()
            newrow = dsVersion.Tables("Details").NewRow
            newrow("fileid") = myDataRdr("FILEID")
            newrow("Filename") = myDataRdr("FILENAME")
            Me.Text = " Version History - " & myDataRdr("FILENAME")
            ' Both size columns get the current size, and the version number is maxVerNo, which is
            ' how the rest of the form recognises this row.
            newrow(2) = myDataRdr("CurrentSize")
            newrow(3) = myDataRdr("CurrentSize")
            newrow("filecreatedate") = myDataRdr("filecreateddate")
            newrow("versionnote") = myDataRdr("versionnote")
            newrow("version") = maxVerNo
            dsVersion.Tables("Details").Rows.Add(newrow)

            ' identify icon
            clmimage = New DataColumn
            clmimage.DataType = Type.GetType("System.Object")
            clmimage.ColumnName = "ColImage"
            dsVersion.Tables("Details").Columns.Add(clmimage)
            lookupimages = New clsGetIcon
            For i = 0 To dsVersion.Tables("Details").Rows.Count - 1
                ' Column 3 is copied over column 2 for every row, so the hidden column 2 ends up
                ' equal to the displayed Size.
                dsVersion.Tables("Details").Rows(i)(2) = dsVersion.Tables("Details").Rows(i)(3)
                ext = dsVersion.Tables("Details").Rows(i).Item("filename")
                ' Names without a dot use the key "Dirgh". An extension not yet in IconArray gets
                ' its default icon added to iconList and a matching combo item, so IconArray
                ' positions and iconList indexes stay in step.
                If InStr(ext, ".", CompareMethod.Text) > 0 Then
                    extension = ext.Substring(ext.LastIndexOf("."))
                Else
                    extension = "Dirgh"
                End If
                If IDX = -1 Then
                    nidx = IconArray.IndexOf(extension) 'returns -1 if not found in iconarray.
                    If nidx = -1 Then
                        iconList.Images.Add(lookupimages.GetDefaultIcon(extension, IconType.select_file, True))
                        IconArray.Add(extension)
                        objMain.iconCombo.SmallImages = iconList
                        objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                        nidx = IconArray.IndexOf(extension)
                    End If
                End If
                dsVersion.Tables("Details").Rows(i)("ColImage") = nidx
                nidx = IDX
            Next

            ' Columns are addressed by position after binding: 0 id, 1 name, 2 and 3 size, 4
            ' created, 5 version, 6 the version's note, 7 the container's note, then ColImage;
            ' changing the select list order shifts all of these.
            gdVersion.RepositoryItems.Add(objMain.iconCombo)
            gdVersion.DataSource = dsVersion.Tables(0)
            gvVersion.OptionsView.ColumnAutoWidth = False
            gvVersion.Columns.Item(4).DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvVersion.Columns.Item(4).DisplayFormat.FormatString = "g"
            gvVersion.Columns(1).Caption = "File Name"
            gvVersion.Columns(3).Caption = "Size"
            gvVersion.Columns(4).Caption = "Created"
            gvVersion.Columns(5).Caption = "Ver"
            gvVersion.Columns(6).Caption = "Version Notes"
            gvVersion.Columns("ColImage").ColumnEdit = objMain.iconCombo
            gvVersion.Columns("ColImage").VisibleIndex = -1
            gvVersion.Columns(0).VisibleIndex = -1
            gvVersion.Columns(1).VisibleIndex = -1
            gvVersion.Columns(2).VisibleIndex = -1
            gvVersion.Columns(3).VisibleIndex = 3
            gvVersion.Columns(5).VisibleIndex = 2 'version
            gvVersion.Columns(4).VisibleIndex = 4
            gvVersion.Columns(6).VisibleIndex = 5 'version notes
            gvVersion.Columns(7).VisibleIndex = -1
            gvVersion.Columns("ColImage").Caption = ""
            gvVersion.Columns("ColImage").Width = 3
            ' column sizes
            gvVersion.Columns("ColImage").OptionsColumn.AllowEdit = False
            gvVersion.Columns("ColImage").OptionsColumn.AllowSize = False
            gvVersion.Columns(3).Width = 65
            gvVersion.Columns(4).Width = 165
            gvVersion.Columns(5).Width = 45
            gvVersion.Columns(6).Width = 300
            gvVersion.Columns(3).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
            gvVersion.Columns(0).OptionsColumn.AllowEdit = False
            gvVersion.Columns(1).OptionsColumn.AllowEdit = False
            gvVersion.Columns(2).OptionsColumn.AllowEdit = False
            gvVersion.Columns(3).OptionsColumn.AllowEdit = False
            gvVersion.Columns(5).OptionsColumn.AllowEdit = False
            gvVersion.Columns(4).OptionsColumn.AllowEdit = False
            gvVersion.Columns(6).OptionsColumn.AllowEdit = False
            gvVersion.Columns(7).OptionsColumn.AllowEdit = False
            ' Sorting by version ascending puts the current row, numbered maxVerNo, last.
            gvVersion.Columns(5).SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
        Catch ex As Exception
            ' Any exception ends fill_data without a message; this check only makes the
            ' missing-row case explicit.
            If Err.Description = "There are no data to read." Then
                Exit Sub
            End If
        End Try
    End Sub

    Private Sub mi_Delete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_Delete.ItemClick
        Try
            Delete_Data()
            If gvVersion.RowCount = 1 Then
                btnOk.Enabled = False
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub mi_setascurrent_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_setascurrent.ItemClick
        Try
            SetasCurrent()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Deletes each selected stored version, first the file through clsFileServer and then its
    ''' fileversion row, with no transaction, and refills the grid at the end. Rows are handled in
    ''' selection order, and an early exit keeps the deletions already made.
    ''' </summary>
    Private Sub Delete_Data()
        Dim filedesc As String
        Dim selRowHand() As Integer
        Dim j As Int16
        Dim fileNum As Integer
        Dim fbTsact As FbTransaction
        ' Set before the confirmation, so Enter-to-open in gdVersion_KeyUp stops even if the user
        ' answers No.
        bolDelete = True
        If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A131"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            selRowHand = gvVersion.GetSelectedRows()
            For j = 0 To selRowHand.Length - 1
                VerFileid = gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns(0))
                ' Reaching the current row, with its ten-character id, ends the method at once;
                ' earlier rows stay deleted and fill_data is not called.
                If VerFileid.Length = 10 Then
                    Exit Sub
                End If
                strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
                ext = gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns(1))
                If InStr(ext, ".") > 0 Then
                    ext = ext.Substring(ext.LastIndexOf("."))
                Else
                    ext = ""
                End If
                Try

                    ' A version file held open elsewhere cannot be opened with LockRead, so it is
                    ' left alone and the loop stops.
                    fileNum = FreeFile()
                    FileOpen(FreeFile(), strMainPath + "\" + strPath + VerFileid + ext, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                    FileClose(fileNum)
                Catch XCp As Exception
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                clsFS = New clsFileServer
                ' The database row is deleted only after the file server reports the file deleted;
                ' a failed file delete stops the loop with both kept.
                If Not clsFS.DoAction(clsFileServer.Action.Delete, strPath & VerFileid & ext, "", Nothing) Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If


                ' Matches the full version id from column 0, so only that version's row is
                ' removed.
                sqlStr = "delete from fileversion where fileid=@fileid"
                myCmd = New FbCommand(sqlStr, fbcon)
                myCmd.Parameters.Add("@fileid", gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns(0)))
                myCmd.ExecuteNonQuery()

            Next
            bolDelete = True
            fill_data()
        End If


    End Sub

    ''' <summary>
    ''' Focuses the row under the pointer and records whether a row was hit, which
    ''' gvVersion_DoubleClick reads. A right-click on a row sets up the context menu for the current
    ''' selection and shows it at the mouse position.
    ''' </summary>
    Private Sub gvVersion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvVersion.MouseUp
        Dim hInfo As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        Dim selRowHand() As Integer
        Dim j As Integer
        hInfo = gvVersion.CalcHitInfo(New Point(e.X, e.Y))
        If hInfo.HitTest.ToString = "RowCell" Or hInfo.HitTest.ToString = "RowIndicator" Then
            gvVersion.FocusedRowHandle = hInfo.RowHandle
            bolDblClick = True

            If e.Button = MouseButtons.Right Then
                If chkOutflag = "0" Then
                    ' The current row may only be opened, never deleted or restored.
                    If gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSION")) = maxVerNo Then
                        mi_Delete.Enabled = False
                        mi_setascurrent.Enabled = False
                        miOpen.Enabled = True
                    Else
                        mi_Delete.Enabled = True
                        ' With several rows selected, delete stays on only if none of them is the
                        ' current row, while open, set-as-current and edit-notes go off because
                        ' they act on one row.
                        If gvVersion.SelectedRowsCount > 1 Then
                            selRowHand = gvVersion.GetSelectedRows()
                            System.Windows.Forms.Application.DoEvents()
                            If Not selRowHand Is Nothing Then
                                For j = 0 To selRowHand.Length - 1
                                    If gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns("VERSION")) = maxVerNo Then
                                        mi_Delete.Enabled = False
                                        System.Windows.Forms.Application.DoEvents()
                                        Exit For
                                    Else
                                        mi_Delete.Enabled = True
                                    End If
                                Next
                            End If
                            miOpen.Enabled = False
                            mi_setascurrent.Enabled = False
                            blnEditVersion.Enabled = False
                        Else

                            miOpen.Enabled = True
                            blnEditVersion.Enabled = True
                            mi_setascurrent.Enabled = True
                        End If
                    End If


                Else
                    ' A checked-out file allows neither deleting nor restoring; the other items
                    ' keep their previous state.
                    mi_Delete.Enabled = False
                    mi_setascurrent.Enabled = False
                End If

                popUpVersion.ShowPopup(MousePosition)
            End If

        Else
            bolDblClick = False
        End If


    End Sub

    ''' <summary>
    ''' Keeps btnOk and btnDelete in step with the selection by the same rules as the context menu:
    ''' neither may act on the current row, restore needs a single selected row, and nothing is
    ''' enabled while the file is checked out.
    ''' </summary>
    Private Sub gvVersion_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles gvVersion.SelectionChanged
        If gvVersion.SelectedRowsCount > 1 Then
            btnOk.Enabled = False
        End If
        Dim selRowHand() As Integer
        Dim j As Integer

        ' Whatever the selection, the grid is made read-only again at the end, which ends any note
        ' editing started from the menu.
        Try
            If chkOutflag = "0" Then
                If gvVersion.SelectedRowsCount > 1 Then
                    selRowHand = gvVersion.GetSelectedRows()
                    System.Windows.Forms.Application.DoEvents()
                    If Not selRowHand Is Nothing Then
                        For j = 0 To selRowHand.Length - 1
                            If gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns("VERSION")) = maxVerNo Then
                                btnDelete.Enabled = False
                                System.Windows.Forms.Application.DoEvents()
                                Exit For
                            Else
                                btnDelete.Enabled = True
                            End If
                        Next
                    End If
                    btnOk.Enabled = False
                    System.Windows.Forms.Application.DoEvents()
                Else
                    ' For a single selection each examined row sets both buttons; reaching the
                    ' current row disables both and stops.
                    selRowHand = gvVersion.GetSelectedRows()
                    System.Windows.Forms.Application.DoEvents()
                    If Not selRowHand Is Nothing Then
                        For j = 0 To selRowHand.Length - 1
                            If gvVersion.GetRowCellValue(selRowHand(j), gvVersion.Columns("VERSION")) = maxVerNo Then
                                btnDelete.Enabled = False
                                btnOk.Enabled = False
                                System.Windows.Forms.Application.DoEvents()
                                Exit For
                            Else
                                btnOk.Enabled = True
                                btnDelete.Enabled = True
                            End If
                        Next
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End If
                If gvVersion.RowCount = 1 Then
                    btnOk.Enabled = False
                    btnDelete.Enabled = False
                End If
            End If
            ' make the grid uneditable
            gvVersion.OptionsBehavior.Editable = False
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub mi_Folder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_Folder.ItemClick

        Download_Files(True)
    End Sub
    ''' <summary>
    ''' Copies the selected versions to a folder through clsCheckinCheckout.PasteFolderFile, one row
    ''' at a time, under names that carry the version number. A flag of True asks for a destination
    ''' folder, and False uses an Email folder under the temp path. Nothing happens when the focused
    ''' tree node is tagged "SV".
    ''' </summary>
    Private Sub Download_Files(ByVal flag As Boolean)
        Dim dlg As FolderBrowserDialog
        Dim strDestFolder As String
        Dim rowCount As Integer
        Dim strExportName As String
        Dim dotidx As Integer
        Dim selRowHand() As Integer
        Dim cchkout As clsCheckinCheckout
        Dim index As Integer
        If objMain.trvExplorer.FocusedNode.Tag = "SV" Then
            Exit Sub
        End If
        dlg = New FolderBrowserDialog
        frmScroll = New frmProgress(True)
        selRowHand = gvVersion.GetSelectedRows()
        strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
        ' dtTable rows hold the export name, the path relative to strMainPath without extension,
        ' and the size text from column 3; each row goes to PasteFolderFile as soon as it is
        ' added, by its loop index.
        dtTable = New DataTable
        dtTable.Columns.Add("Name")
        dtTable.Columns.Add("path")
        dtTable.Columns.Add("size")
        If flag Then
            ' Cancelling the folder dialog exits before any file is copied.
            If dlg.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            If dlg.SelectedPath Is Nothing Then
                Exit Sub
            Else
                strDestFolder = dlg.SelectedPath.ToString
            End If
        Else
            ' Without the folder dialog, the files go to the Melranex\Email folder under the temp
            ' path.
            strDestFolder = Path.GetTempPath + "Melranex\Email"
        End If
        Try
            For rowCount = 0 To selRowHand.Length - 1
                cchkout = New clsCheckinCheckout
                VerFileid = gvVersion.GetRowCellValue(selRowHand(rowCount), gvVersion.Columns(0))
                ext = gvVersion.GetRowCellValue(selRowHand(rowCount), gvVersion.Columns(1))
                If InStr(ext, ".") > 0 Then
                    ext = ext.Substring(ext.LastIndexOf("."))
                Else
                    ext = ""
                End If
                strExportName = gvVersion.GetRowCellValue(selRowHand(rowCount), gvVersion.Columns(1))
                ' The export name is the name up to its last dot, then "V", the version number and
                ' the extension, so "plan.dwg" at version 3 becomes "planV3.dwg". A name with no
                ' dot makes Substring throw, and the handler ends the loop.
                strExportName = strExportName.Substring(0, strExportName.LastIndexOf(".")) + "V" & gvVersion.GetRowCellValue(selRowHand(rowCount), gvVersion.Columns(5)) & ext
                myArray(0) = strExportName
                myArray(1) = strPath + VerFileid
                myArray(2) = gvVersion.GetRowCellValue(selRowHand(rowCount), gvVersion.Columns(3))
                dtTable.Rows.Add(myArray)

                cchkout.PasteFolderFile(dtTable.Rows(rowCount), strDestFolder, False, Nothing, False, False)

                ' The progress bar advances one step per copied file.
                frmScroll.pbcFile.Increment(1)
                frmScroll.pbcFile.Update()
            Next
            cchkout = Nothing
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the double-click code, so it opens something only when the last mouse-up hit a row.
    ''' </summary>
    Private Sub miOpen_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpen.ItemClick
        Try
            gvVersion_DoubleClick(sender, e)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the shared dsCutCopy with one Container row per selected version and sets
    ''' objMain.cutCopyFlag to "Copy"; the clipboard is first emptied of text and of any file-drop
    ''' data.
    ''' </summary>
    Private Sub mi_Copy_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_Copy.ItemClick
        Dim filename As String
        Dim strVersionPath As String
        Dim fileSize As Long
        Dim filesizestr As String
        Dim selRowHand() As Integer
        Dim i As Integer
        Dim objClipboard As DataObject
        objClipboard = New DataObject
        Try

            selRowHand = gvVersion.GetSelectedRows()
            objClipboard = ClipboardData()


            objClipboard.SetData("")

            If objClipboard.GetDataPresent(DataFormats.FileDrop) = True Then
                Clipboard.SetDataObject("")
                objClipboard.SetData("")
            End If
            objMain.cutCopyFlag = "Copy"
            dsCutCopy.Clear()
            For i = 0 To selRowHand.Length - 1
                filename = gvVersion.GetRowCellValue(selRowHand(i), gvVersion.Columns(1))

                ' The current row points at Filepath itself, and a stored version points at
                ' Filepath followed by its version padded to five digits, so version 3 appends
                ' "00003".
                If gvVersion.GetRowCellValue(selRowHand(i), gvVersion.Columns("VERSION")) = maxVerNo Then
                    strVersionPath = Filepath
                Else
                    strVersionPath = (Filepath + gvVersion.GetRowCellValue(selRowHand(i), gvVersion.Columns("VERSION")).ToString.PadLeft(5, "0"))
                End If

                ' Size text such as "4 KB" loses its last two characters, leaving "4 ", which
                ' converts to 4 and becomes 4096 bytes, so the count is only as exact as the
                ' kilobytes shown.
                filesizestr = gvVersion.GetRowCellValue(selRowHand(i), gvVersion.Columns(3)).ToString
                fileSize = filesizestr.Substring(0, (filesizestr.Trim.Length - 2))

                fileSize = fileSize * 1024
                ' Passed with an empty description, audit flag "T", version flag "0", the focused
                ' tree node's tag as parent and "File" as the type.
                copyVersion(filename, strVersionPath, "", fileSize, "T", "0", objMain.trvExplorer.FocusedNode.Tag, "File")

            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            objClipboard = Nothing
            selRowHand = Nothing
        End Try


    End Sub
    ''' <summary>
    ''' Appends one row to dsCutCopy's Container table. SFilepath is fpath plus the file name's last
    ''' extension, so fpath "docs\x00003" with "plan.dwg" gives "docs\x00003.dwg", and ParentPath is
    ''' FFStatus with a leading backslash.
    ''' </summary>
    Private Sub copyVersion(ByVal fname As String, ByVal fpath As String, ByVal description As String, ByVal filesize As Long, ByVal Auditflg As Char, ByVal versionflg As Char, ByVal ParentPath As String, ByVal FFStatus As String)

        Try
            Dim ds As DataSet = dsCutCopy
            Dim drFile As DataRow = ds.Tables("Container").NewRow

            drFile(ds.Tables("Container").Columns("parenttag")) = ParentPath
            drFile(ds.Tables("Container").Columns("Filename")) = fname
            drFile(ds.Tables("Container").Columns("fileDesc")) = description
            drFile(ds.Tables("Container").Columns("fileSize")) = filesize
            drFile(ds.Tables("Container").Columns("Auditflag")) = Auditflg
            drFile(ds.Tables("Container").Columns("versionFlag")) = versionflg
            drFile(ds.Tables("Container").Columns("versionNotes")) = ""
            drFile(ds.Tables("Container").Columns("DFilepath")) = ""
            If InStr(fname, ".", CompareMethod.Text) Then
                drFile(ds.Tables("Container").Columns("SFilepath")) = fpath + fname.Substring(fname.LastIndexOf("."))
            Else
                drFile(ds.Tables("Container").Columns("SFilepath")) = fpath
            End If
            drFile(ds.Tables("Container").Columns("ParentPath")) = "\" & FFStatus
            ds.Tables("Container").Rows.Add(drFile)
            dsCutCopy = ds
            ds = Nothing


        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens the profile form for the focused row without blocking. The local Filepath hides the
    ''' field and holds the tree node's display path, and "4 KB" becomes "4 ", then 4 * 1024, stored
    ''' back as the text "4096".
    ''' </summary>
    Private Sub mi_properties_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_properties.ItemClick
        Dim modifieddate As String
        Dim properties As frmFilProfile
        Dim Filepath As String
        Dim filename As String
        Dim filesize As String
        Dim filecreateddate As String
        Dim versionno As String
        Dim VersionNotes As String

        Try

            filename = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))

            Filepath = GetDisplayTextPath(objMain.trvExplorer.FocusedNode)
            filesize = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(3))
            filecreateddate = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(4))
            versionno = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(5))
            filesize = filesize.Replace("KB", "")

            filesize = CLng(filesize) * 1024
            Try
                properties = New frmFilProfile(filename, Filepath, filesize, filecreateddate, versionno)
                properties.Show()
            Catch ex As Exception
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Makes only the version-notes column editable: columns 0 to 6 are locked, then 6 is unlocked,
    ''' and column 7 stays locked from fill_data. An Enter is queued with SendKeys and the grid then
    ''' takes focus, so the queued key is handled there. blnEditflag lets gdVersion_KeyUp swallow
    ''' that Enter instead of opening the file.
    ''' </summary>
    Private Sub blnEditVersion_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles blnEditVersion.ItemClick
        Dim startnum As Int16
        Try
            gvVersion.OptionsBehavior.Editable = True
            startnum = 0
            Do
                gvVersion.Columns(startnum).OptionsColumn.AllowEdit = False
                startnum = startnum + 1
            Loop Until startnum > 6
            gvVersion.Columns(6).OptionsColumn.AllowEdit = True
            gvVersion.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
            gvVersion.FocusedColumn = gvVersion.Columns(6)
            strcolname = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(6))
            btnfocus.Focus()
            System.Windows.Forms.SendKeys.Send("{ENTER}")
            gdVersion.Focus()
            blnEditflag = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves an edited note to the container row for the current row, or to the matching
    ''' fileversion row otherwise, and then locks the notes column again.
    ''' </summary>
    Private Sub gvVersion_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvVersion.CellValueChanged
        Dim value As String
        Dim cmdNote As FbCommand
        ' Apostrophes are doubled before the length check, so each counts twice. A 248-character
        ' note with three apostrophes measures 251 and is cut to 249 characters, then written back
        ' to the cell with single apostrophes. A missing value becomes an empty string.
        value = Replace(gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSIONNOTE")), "'", "''")
        If value Is Nothing Then
            value = ""
        End If

        If value.Length > 250 Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A200"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            value = value.Substring(0, 249)
            gvVersion.SetFocusedRowCellValue(gvVersion.Columns("VERSIONNOTE"), Replace(value, "''", "'"))
            Exit Sub
        End If
        Try

            cmdNote = New FbCommand
            cmdNote.Connection = fbcon

            ' The current row's note lives on the container row; saving it is followed by
            ' re-indexing the stored file with the new note through clsFileServer.CreateIndexing.
            If gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSION")) = maxVerNo Then
                cmdNote.CommandText = "Update Container set  versionnote =@versionnote where Fileid = @fileid"
                cmdNote.Parameters.Add("@versionnote", value.Replace("''", "'"))
                cmdNote.Parameters.Add("@fileid", gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID")))
                cmdNote.ExecuteNonQuery()
                Dim rdr1 As FbDataReader
                Dim drFile As DataRow
                Dim ds As DataSet
                Dim arr(1) As String

                cmdNote.CommandText = "select * from container where fileid=@fileid"
                cmdNote.Parameters.Clear()
                cmdNote.Parameters.Add("@fileid", gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID")))
                rdr1 = cmdNote.ExecuteReader()

                clsFS = New clsFileServer


                ' The first '>'-separated part of GetPath's result is split at its last backslash
                ' into a folder under strMainPath and a name, and the container file's extension
                ' is added to the name: "a\b\f" with "plan.dwg" gives folder strMainPath\a\b and
                ' name "f.dwg".
                arr = GetPath(gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID")), gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1)), 0, Nothing).Split(">")

                ds = myDataset()
                While rdr1.Read
                    drFile = ds.Tables("Container").NewRow
                    drFile(ds.Tables("Container").Columns("fileid")) = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID"))
                    drFile(ds.Tables("Container").Columns("filename")) = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))
                    drFile(ds.Tables("Container").Columns("fileDesc")) = rdr1.Item("FileDesc")
                    drFile(ds.Tables("Container").Columns("versionNotes")) = value
                    ' The dates come from the container row and are formatted MM/dd/yyyy, like the
                    ' row SetasCurrent builds.
                    drFile(ds.Tables("Container").Columns("CREATEDDATE")) = Format(rdr1.Item("FILECREATEDDATE"), ("MM/dd/yyyy"))
                    drFile(ds.Tables("Container").Columns("MODIFIEDDATE")) = Format(rdr1.Item("FILEMODIFIEDDATE"), ("MM/dd/yyyy"))
                    drFile(ds.Tables("Container").Columns("ACCESSEDDATE")) = Format(rdr1.Item("FILEACCESSEDDATE"), ("MM/dd/yyyy"))
                    clsFS.strVersionNote = value
                    clsFS.dtFileRow = drFile
                    clsFS.intAction = clsFileServer.Action.Download


                    If InStr(rdr1.Item("Filename"), ".") Then
                        clsFS.CreateIndexing(strMainPath.ToString + "\" + arr(0).ToString.Substring(0, arr(0).ToString.LastIndexOf("\")), arr(0).ToString.Substring(arr(0).ToString.LastIndexOf("\") + 1) & rdr1.Item("Filename").ToString.Substring(rdr1.Item("Filename").ToString.LastIndexOf(".")), True)
                    Else
                        clsFS.CreateIndexing(strMainPath.ToString + "\" + arr(0).ToString.Substring(0, arr(0).ToString.LastIndexOf("\")), arr(0).ToString.Substring(arr(0).ToString.LastIndexOf("\") + 1), True)
                    End If
                    clsFS = Nothing

                End While
                rdr1.Close()

                cmdNote.Dispose()
            Else
                ' Stored versions are matched by both full id and version number.
                cmdNote.CommandText = "Update fileversion set  versionnote =@versionnote where Fileid = @fileid and version = @version"
                cmdNote.Parameters.Add("@versionnote", value.Replace("''", "'"))
                cmdNote.Parameters.Add("@fileid", gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("FILEID")))
                cmdNote.Parameters.Add("@version", gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns("VERSION")))
                cmdNote.ExecuteNonQuery()
                cmdNote.Dispose()
            End If

            ' Relocking the column means each note edit needs the menu item again.
            gvVersion.Columns("VERSIONNOTE").OptionsColumn.AllowEdit = False
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the grid opens the focused row like a double-click, but without the preview form or
    ''' the temp download for "SV" roots. It does nothing after a delete attempt. The first Enter
    ''' after note editing starts only clears blnEditflag.
    ''' </summary>
    Private Sub gdVersion_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gdVersion.KeyUp
        Dim strxmlpath As String
        Dim arrPath As System.Array
        If bolDelete = False Then
            If e.KeyData = Keys.Enter Then
                If blnEditflag = True Then
                    blnEditflag = False
                Else
                    Try
                        If gvVersion.RowCount <= 0 Then
                            Exit Sub
                        End If
                        ext = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1))
                        VerFileid = gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(0))
                        strPath = Filepath.Substring(0, Filepath.LastIndexOf("\") + 1)
                        If InStr(ext, ".") > 0 Then
                            ext = ext.Substring(ext.LastIndexOf("."))
                        Else
                            ext = ""
                        End If
                        ' Same precedence as in the double-click handler: only the current row of
                        ' a checked-out file opens from the checkout folder.
                        If chkOutflag = "1" And VerFileid.Length > 10 Or chkOutflag = "0" Then
                            If File.Exists(strMainPath + "\" + strPath + VerFileid + ext) Then
                                If InStr(ext, ".") Then
                                    File.SetAttributes(strMainPath + "\" + strPath + VerFileid + ext, FileAttributes.ReadOnly)

                                    Try
                                        System.Diagnostics.Process.Start(strMainPath + "\" + strPath + VerFileid + ext)

                                    Catch ex As Exception
                                        ' Only these two exception messages lead to the Open With
                                        ' dialog; other failures are dropped.
                                        If ex.Message = "No application is associated with the specified file for this operation" OrElse ex.Message = "Access denied" Then
                                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath + "\" + strPath + VerFileid + ext, AppWinStyle.NormalFocus, True)
                                        End If

                                    End Try
                                Else

                                    File.SetAttributes(strMainPath + "\" + strPath + VerFileid, FileAttributes.ReadOnly)
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath + "\" + strPath + VerFileid, AppWinStyle.NormalFocus, True)

                                End If
                                ' Only opening the current row writes a View audit event.
                                If VerFileid.Length = 10 Then
                                    AddEvent(VerFileid, AuditEvent.View, Nothing, False)
                                End If

                            Else
                                XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK)
                                Exit Sub
                            End If

                        Else
                            strxmlpath = getXml("CheckoutPath")
                            arrPath = Split(GetPath(VerFileid, gvVersion.GetRowCellValue(gvVersion.FocusedRowHandle, gvVersion.Columns(1)), 0, Nothing), ">")
                            If File.Exists(strxmlpath & "\" & arrPath(1)) Then
                                If InStr(ext, ".") Then
                                    Try

                                        System.Diagnostics.Process.Start(strxmlpath & "\" & arrPath(1))

                                    Catch ex As Exception
                                        Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strxmlpath & "\" & arrPath(1), AppWinStyle.NormalFocus, True)
                                    End Try

                                Else
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strxmlpath & "\" & arrPath(1), AppWinStyle.NormalFocus, True)
                                End If

                            Else
                                XtraMessageBox.Show((Message("A181")) & vbCrLf & Message("A182"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If

                        End If
                    Catch ex As Exception
                        If Show_Error = True Then
                            MessageBox.Show(ex.ToString)
                        End If
                    End Try
                End If
            End If
        End If
    End Sub

End Class
