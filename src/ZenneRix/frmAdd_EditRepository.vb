' Dialog that adds, moves or copies a document repository folder, or removes one, and keeps the
' shared repository table dsRep in step with the disk. The mode passed to the constructor (1 new,
' 2 edit, 3 copy) decides how Load sets up the form, how browsing behaves and which branch
' btnOk_Click takes. A new repository gets its folder tree built here and a fresh Firebird
' database created by NewRepository from an SQL script. Edit and copy instead duplicate the
' existing tree with copyDirectory, and edit and remove then delete the old tree with
' DeleteFolderRep. When the affected repository is the current one, the shared connection fbcon is
' closed around the copy, and after a move the application restarts.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports FirebirdSql.Data.Firebird.Isql
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Public Class frmAdd_EditRepository
    Inherits DevExpress.XtraEditors.XtraForm
    Public blnAddEdit As Boolean
    ''' <summary>
    ''' The row being edited, copied or removed. Modes 2 and 3 and the remove button read its
    ''' LOCATION, DESCRIPTION and CURR, so it must be supplied for those modes.
    ''' </summary>
    Dim dtCurrRow As DataRow    ' contains current row 
    ''' <summary>
    ''' Position of that same row in dsRep's tbRep table. The edit and copy branches index the table
    ''' with it, so it must match dtCurrRow.
    ''' </summary>
    Dim dtRowIndex As Integer    ' contains current row index
    Dim duplicateId As Integer  ' varible to hold duplicate ID if found during addition of new repository
    ''' <summary>
    ''' Filled by CheckExistance with the tbRep rows whose LOCATION equals the parent folder being
    ''' checked.
    ''' </summary>
    Dim foundRows() As DataRow
    ''' <summary>
    ''' Set by copyDirectory when any file or folder copy fails. Recursive calls see it and stop,
    ''' and btnOk_Click clears it before each attempt.
    ''' </summary>
    Dim blnRepExp As Boolean = False
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Selects the dialog's behavior: 1 adds a new repository, 2 edits and possibly moves an
    ''' existing one, 3 copies an existing one to a new folder. Other values take no mode-specific
    ''' branch in Load or btnOk_Click.
    ''' </summary>
    Public OperMode As Short

    ''' <summary>
    ''' Takes the mode and, for modes 2 and 3, the source row and its index in tbRep. A rowIndex of
    ''' 0 leaves dtRowIndex at its default, which is also 0, so the first row still works.
    ''' </summary>
    Public Sub New(ByVal intMode As Short, Optional ByVal dtRow As DataRow = Nothing, Optional ByVal rowIndex As Integer = 0)
        MyBase.New()

        OperMode = intMode  ' setting new or edit mode
        dtCurrRow = dtRow   ' setting current row from dataset
        If rowIndex <> 0 Then
            dtRowIndex = rowIndex
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


#Region " Loading "

    ''' <summary>
    ''' Sets the title and buttons for the mode. In modes 1 and 3 OK stays disabled until
    ''' btnBrowse_Click yields a folder. In mode 2 the remove button appears only when the row's
    ''' CURR is not 1, so the current repository cannot be deleted from here. Errors are displayed
    ''' only when Show_Error is set.
    ''' </summary>
    Private Sub frmAdd_EditRepository_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            If OperMode = 1 Then     ' setting for adding new repository
                Me.Text = strDPETitle & " - New Repository"
                btnRmvRep.Visible = False
                btnOk.Enabled = False
            ElseIf OperMode = 2 Then
                Me.Text = strDPETitle & " - Edit Repository"
                Me.txtDesc.Text = dtCurrRow.Item("DESCRIPTION")
                Me.txtLoc.Text = dtCurrRow.Item("LOCATION")
                txtLoc.ToolTip = txtLoc.Text
                If dtCurrRow.Item("CURR") = 1 Then
                    btnRmvRep.Visible = False
                Else
                    btnRmvRep.Visible = True
                End If
            ElseIf OperMode = 3 Then
                Me.Text = strDPETitle & " - Copy Repository"
                btnRmvRep.Visible = False
                btnOk.Enabled = False
            End If
            LoadApplicationIcon(Me)
        Catch ex As Exception   'if any error catch it
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region " Saving Data (Adding / Editing ) "

    ''' <summary>
    ''' Reads the largest ID in DocsRepo over the shared connection fbcon and adds one, so a top ID
    ''' of 7 gives 8. If the query throws, the error is swallowed and the function returns the
    ''' Integer default 0.
    ''' </summary>
    Public Function GetMaxID() As Integer   ' function to retreive the next repository id
        Try
            Dim cmd As New FbCommand
            With cmd
                .CommandText = "select max(ID) from DocsRepo"
                .Connection = fbcon
                GetMaxID = CInt(.ExecuteScalar + 1)    ' returing the value (+1 bec as we want to set a new value )
            End With
        Catch ex As Exception    ' if any error , catch it
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' strPath is the repository's data folder with a trailing backslash, and the database goes
    ''' into its Tab subfolder, which btnOk_Click creates first. Steps in order: replace any
    ''' existing database file, create an empty one, run the schema script, copy the Drawericon rows
    ''' from the currently open database, stamp the version, then close and clear the pool. Returns
    ''' True on success and False after any exception.
    ''' </summary>
    Private Function NewRepository(ByVal strPath As String) As Boolean
        Dim cn As FbConnection
        Dim cmd As FbCommand
        Dim da, da2 As FbDataAdapter
        Dim ds, ds2 As DataSet
        Dim dr As DataRow
        Dim bytData() As Byte
        Dim fStream As FileStream
        Dim stmScript As Stream
        Dim objFbScript As FbScript
        Dim strScript As String
        Dim strStatement As String
        Dim objBatch As FbBatchExecution
        Dim Cb As FbCommandBuilder
        Try
            ' One connection string serves both to create the database file and to open the
            ' connection that fills it.
            Dim cs As New FbConnectionStringBuilder("Local Server=" & Environment.MachineName & ";Database=" & strPath & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd)

            ' CreateDatabase fails if the file already exists, so a leftover database in this
            ' folder is deleted first.
            If File.Exists(cs.Database) Then
                File.Delete(cs.Database)
            End If

            FbConnection.CreateDatabase(cs.ToString)
            ' The script is looked up in the application folder read from the registry. That value
            ' is used directly as a prefix, so it must end with a separator.
            strScript = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AppPath")
            If File.Exists(strScript & "NewDataScript.sql") Then
                objFbScript = New FbScript(strScript & "NewDataScript.sql")
            Else
                ' When no script is on disk, the embedded resource is written out to the
                ' application folder so that FbScript can read it from a file.
                stmScript = Assembly.GetExecutingAssembly().GetManifestResourceStream(GetType(MainModule), "NewDataScript.sql")
                ' ReDim to Length yields Length+1 elements, so UBound(bytData) equals Length and
                ' the Write below writes exactly the resource's byte count.
                ReDim bytData(stmScript.Length)
                stmScript.Read(bytData, 0, CInt(stmScript.Length))
                stmScript.Close()
                Application.DoEvents()
                fStream = New FileStream(strScript & "NewDataScript.sql", FileMode.Create, FileAccess.Write)
                fStream.Write(bytData, 0, UBound(bytData))
                fStream.Close()
                objFbScript = New FbScript(strScript & "NewDataScript.sql")
            End If
            ' Parse splits the script into separate statements in Results, and these run as one
            ' batch on the new connection.
            objFbScript.Parse()
            cn = New FbConnection(cs.ToString)
            cn.Open()
            objBatch = New FbBatchExecution(cn)
            For Each strStatement In objFbScript.Results
                objBatch.SqlStatements.Add(strStatement)
            Next
            objBatch.Execute()

            ds = New DataSet
            ds2 = New DataSet
            ' da2 reads from the shared connection fbcon, which is the repository currently open,
            ' while da reads the same table in the new database. Rows are copied by value through
            ' ItemArray and inserted by the command builder attached to da.
            da2 = New FbDataAdapter("Select * from Drawericon", fbcon)
            da2.Fill(ds, "Drawericon")
            da = New FbDataAdapter("Select * from Drawericon", cn)
            da.Fill(ds2, "Drawericon")
            Cb = New FbCommandBuilder(da)
            For Each dr In ds.Tables("Drawericon").Rows
                ds2.Tables("Drawericon").Rows.Add(dr.ItemArray)
            Next
            da.Update(ds2, "Drawericon")
            ds.Dispose()
            ds2.Dispose()
            da.Dispose()
            cmd = New FbCommand
            With cmd
                ' The version value is written only after the schema and icon data are in place.
                ' ExecuteScalar is used here just to run the update.
                .CommandText = "update setting set dbversion = '2.0'"
                .Connection = cn
                .ExecuteScalar()
            End With
            cmd.Dispose()
            cn.Close()
            ' Clearing this connection's pool releases the pooled handle to the new file once
            ' creation is done.
            FbConnection.ClearPool(cn)

            cn.Dispose()
            Return True

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' Only an open connection is closed here. Errors during this cleanup are ignored so
            ' the False result is still returned.
            If Not cn Is Nothing AndAlso cn.State = ConnectionState.Open Then
                Try
                    cn.Close()
                    FbConnection.ClearPool(cn)
                    cn.Dispose()
                Catch ex1 As Exception
                End Try
            End If
            Return False
        Finally
            ' Runs on success and on failure alike. It deletes the script file in the application
            ' folder whether it was extracted above or was already there.
            If File.Exists(strScript & "NewDataScript.sql") Then
                File.Delete(strScript & "NewDataScript.sql")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Validates the description, builds the target data folder and then branches on OperMode. Each
    ''' mode checks the target against every existing LOCATION and against CheckExistance before
    ''' touching the disk, and every refusal sets DialogResult to Cancel. A result of OK means tbRep
    ''' was changed.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim dRow As DataRow
        Dim wait As WaitDialogForm
        Dim strOldLoc, strNewLoc As String
        Try
            ' strNewLoc always ends with a backslash. For example, "D:\Repos" and "D:\Repos\" both
            ' give "D:\Repos\Melranex Data\".
            If txtLoc.Text.EndsWith("\") Then
                strNewLoc = txtLoc.Text & "Melranex Data\"
            Else
                strNewLoc = txtLoc.Text & "\Melranex Data\"
            End If
            If txtDesc.Text.Trim = "" Then      ' if repo desc is empty prompt if message
                XtraMessageBox.Show(Message("A254"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Clears the copy-failure flag left by an earlier attempt in this dialog. Without
            ' this, copyDirectory would return False at once.
            blnRepExp = False
            If OperMode = 1 Then     ' if action is adding a new repository
                Dim i As Short
                For i = 0 To dsRep.Tables("tbRep").Rows.Count - 1
                    ' InStr uses a text compare, so the match ignores case. The second test takes
                    ' the parent folder twice: "D:\Repos\Melranex Data\" gives "D:\Repos", and a
                    ' chosen folder whose path contains "Melranex Data" is rejected.
                    If InStr(strNewLoc & "Melranex Data", dsRep.Tables("tbRep").Rows(i).Item("LOCATION") & "Melranex Data", CompareMethod.Text) <> 0 OrElse InStr(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(strNewLoc)), "Melranex Data", CompareMethod.Text) <> 0 Then
                        XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.DialogResult = DialogResult.Cancel
                        Exit Sub
                    End If
                Next
                ' Besides the loop above, this refuses a parent folder already listed and a target
                ' that already holds a database file.
                If CheckExistance(strNewLoc) = True Then
                    XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = DialogResult.Cancel
                    Exit Sub
                Else
                    wait = New WaitDialogForm("", "Creating new repository." & vbCrLf & "This may take some time. Please wait...", New Size(300, 80))
                    Try
                        ' The three subfolders must exist before NewRepository runs, because it
                        ' writes the database into Tab.
                        Directory.CreateDirectory(strNewLoc & "Docs")
                        Directory.CreateDirectory(strNewLoc & "Idx Data")
                        Directory.CreateDirectory(strNewLoc & "Tab")
                        If NewRepository(strNewLoc) Then
                            wait.Dispose()
                            dRow = dsRep.Tables("tbRep").NewRow
                            ' A new repository is never made current here. CURR is stored as "0".
                            dRow("CURR") = "0"
                            ' LOCATION stores the chosen folder without the "Melranex Data"
                            ' suffix, and every other path here is rebuilt from it.
                            dRow("LOCATION") = txtLoc.Text.Trim
                            dRow("DESCRIPTION") = txtDesc.Text.Trim
                            dsRep.Tables("tbRep").Rows.Add(dRow)
                            Application.DoEvents()
                            XtraMessageBox.Show(Message("A239"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.DialogResult = DialogResult.OK
                        Else
                            wait.Dispose()
                            XtraMessageBox.Show(Message("A246"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.DialogResult = DialogResult.Cancel
                        End If
                    Catch ex As Exception
                        wait.Dispose()
                        XtraMessageBox.Show(Message("A246"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.Cancel
                    End Try
                End If
            ElseIf OperMode = 2 Then    ' if action is editing an existing repository
                ' Rebuilds the old data folder from the stored LOCATION the same way strNewLoc is
                ' built, so the two can be compared.
                strOldLoc = dtCurrRow.Item("LOCATION")
                If strOldLoc.EndsWith("\") Then
                    strOldLoc = strOldLoc & "Melranex Data\"
                Else
                    strOldLoc = strOldLoc & "\Melranex Data\"
                End If
                ' This is a plain string comparison, so it is case-sensitive: "D:\Repos" against
                ' "d:\repos" counts as a move. With the folder unchanged, only the description is
                ' updated. If the description is unchanged too, the result is Cancel.
                If strOldLoc = strNewLoc Then
                    If dtCurrRow.Item("DESCRIPTION").ToString = txtDesc.Text.Trim Then
                        Me.DialogResult = DialogResult.Cancel
                        Exit Sub
                    Else
                        dsRep.Tables("tbRep").Rows(dtRowIndex).Item("DESCRIPTION") = txtDesc.Text.Trim
                        Me.DialogResult = DialogResult.OK
                        Exit Sub
                    End If
                End If
                ' The move goes ahead only if the old repository is complete: the database file
                ' and both the Docs and Idx Data folders must exist.
                If File.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Tab\DVPSDB.FDB") AndAlso Directory.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Docs") AndAlso Directory.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Idx Data") Then

                    Dim i As Short
                    For i = 0 To dsRep.Tables("tbRep").Rows.Count - 1
                        If InStr(strNewLoc & "Melranex Data", dsRep.Tables("tbRep").Rows(i).Item("LOCATION") & "Melranex Data", CompareMethod.Text) <> 0 OrElse InStr(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(strNewLoc)), "Melranex Data", CompareMethod.Text) <> 0 Then
                            XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.DialogResult = DialogResult.Cancel
                            Exit Sub
                        End If
                    Next
                    ' The user must confirm the move. Answering No returns Cancel and changes
                    ' nothing.
                    If XtraMessageBox.Show(Message("A215"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        If CheckExistance(strNewLoc) = True Then
                            XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.DialogResult = DialogResult.Cancel
                            Exit Sub
                        End If
                        XtraMessageBox.Show(Message("A248"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Application.DoEvents()
                        ' For the current repository the shared connection holds the database
                        ' open. It is closed and all pools are cleared so the file can be copied.
                        If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                            Try
                                fbcon.Close()
                                FbConnection.ClearAllPools()
                            Catch ex1 As Exception
                            End Try
                        End If

                        wait = New WaitDialogForm("", "Transferring repository..." & vbCrLf & "This may take some time. Please wait...", New Size(300, 80))
                        ' The copy happens first and the delete later. If the copy fails, the old
                        ' tree is untouched and, for the current repository, the connection is
                        ' reopened.
                        If copyDirectory(strOldLoc, strNewLoc) = False Then
                            wait.Dispose()
                            XtraMessageBox.Show(Message("A252"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                                Try
                                    fbcon.Open()
                                Catch ex1 As Exception

                                End Try
                            End If
                            Me.DialogResult = DialogResult.Cancel
                            Exit Sub
                        End If

                        ' The old tree is deleted only after a full copy. Files that cannot be
                        ' deleted are left behind without any error.
                        DeleteFolderRep(strOldLoc)
                        wait.Dispose()
                        dsRep.Tables("tbRep").Rows(dtRowIndex).Item("DESCRIPTION") = txtDesc.Text.Trim
                        ' Both columns are written to the row at dtRowIndex, which must be the
                        ' edited row.
                        dsRep.Tables("tbRep").Rows(dtRowIndex).Item("LOCATION") = txtLoc.Text.Trim

                        ' For the current repository, the new location is written to the DVP
                        ' table, the registry and the XML file. The application is then restarted
                        ' from its startup folder with argument "D" and exits, so it reopens from
                        ' the new place.
                        If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                            Application.DoEvents()
                            dsRep.Tables("DVP").Rows(0).Item("docslocation") = strNewLoc
                            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("DocsLocation", strNewLoc)
                            dsRep.WriteXml(xmlDocsRepo)

                            Try
                                fbcon.Dispose()
                            Catch ex1 As Exception

                            End Try

                            XtraMessageBox.Show(Message("A245"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Process.Start(IO.Path.Combine(Application.StartupPath, "DVProf.exe"), "D")
                            Application.Exit()
                        Else
                            XtraMessageBox.Show(Message("A239"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Me.DialogResult = DialogResult.OK
                    Else
                        Me.DialogResult = DialogResult.Cancel
                    End If
                Else
                    XtraMessageBox.Show(Message("A250"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = DialogResult.Cancel
                End If
  
            ElseIf OperMode = 3 Then
                ' Copy mode repeats the move checks but keeps the source, so there is no
                ' confirmation prompt and no deletion.
                strOldLoc = dtCurrRow.Item("LOCATION")
                If strOldLoc.EndsWith("\") Then
                    strOldLoc = strOldLoc & "Melranex Data\"
                Else
                    strOldLoc = strOldLoc & "\Melranex Data\"
                End If
                If File.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Tab\DVPSDB.FDB") AndAlso Directory.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Docs") AndAlso Directory.Exists(dtCurrRow.Item("LOCATION") & "\Melranex Data\Idx Data") Then

                    Dim i As Short
                    For i = 0 To dsRep.Tables("tbRep").Rows.Count - 1
                        If InStr(strNewLoc & "Melranex Data", dsRep.Tables("tbRep").Rows(i).Item("LOCATION") & "Melranex Data", CompareMethod.Text) <> 0 OrElse InStr(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(strNewLoc)), "Melranex Data", CompareMethod.Text) <> 0 Then
                            XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.DialogResult = DialogResult.Cancel
                            Exit Sub
                        End If
                    Next
                    If CheckExistance(strNewLoc) = True Then
                        XtraMessageBox.Show(Message("A247"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Me.DialogResult = DialogResult.Cancel
                        Exit Sub
                    End If
                    XtraMessageBox.Show(Message("A248"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Application.DoEvents()
                    ' The source may be the current repository, whose database file is held by
                    ' fbcon. It is released for the copy and reopened after the new row is added.
                    If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                        Try
                            fbcon.Close()
                            FbConnection.ClearAllPools()
                        Catch ex As Exception

                        End Try
                    End If
                    wait = New WaitDialogForm("", "Transferring repository..." & vbCrLf & "This may take longer time. Please wait...", New Size(300, 80))
                    If copyDirectory(strOldLoc, strNewLoc) = False Then
                        wait.Dispose()
                        XtraMessageBox.Show(Message("A252"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                            Try
                                fbcon.Open()
                            Catch ex1 As Exception

                            End Try
                        End If
                        Me.DialogResult = DialogResult.Cancel
                        Exit Sub
                    End If
                    wait.Dispose()
                    ' The copy is added as a new, non-current row. Rows.Add appends at the end, so
                    ' dtRowIndex still points at the source row in the check below.
                    dRow = dsRep.Tables("tbRep").NewRow
                    dRow("CURR") = "0"
                    dRow("LOCATION") = txtLoc.Text.Trim
                    dRow("DESCRIPTION") = txtDesc.Text.Trim
                    dsRep.Tables("tbRep").Rows.Add(dRow)
                    ' Reopens the shared connection that was closed before the copy.
                    If dsRep.Tables("tbRep").Rows(dtRowIndex).Item("CURR") = 1 Then
                        Application.DoEvents()
                        Try
                            fbcon.Open()
                        Catch ex As Exception

                        End Try
                    End If
                    XtraMessageBox.Show(Message("A239"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.DialogResult = DialogResult.OK
                Else
                    XtraMessageBox.Show(Message("A251"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = DialogResult.Cancel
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
    ''' Returns True when the folder two levels above strPath is already a listed LOCATION, or when
    ''' strPath already contains a database. Single quotes are doubled for the Select filter. For
    ''' example, "D:\Repos\Melranex Data\" looks up LOCATION = 'D:\Repos' with an exact string
    ''' match. If an exception is caught, it returns False.
    ''' </summary>
    Public Function CheckExistance(ByVal strPath As String) As Boolean
        Dim colName As String
        Try
            colName = ""
            foundRows = dsRep.Tables("tbRep").Select("LOCATION = '" & Replace(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(strPath)), "'", "''") & "'")
            ' Appending "Tab\DVPSDB.FDB" assumes strPath ends with a separator, and strNewLoc from
            ' btnOk_Click always does.
            If foundRows.Length > 0 OrElse File.Exists(strPath & "Tab\DVPSDB.FDB") Then
                Return True     ' if found something return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try
    End Function
   
    ''' <summary>
    ''' Recursively copies every file and subfolder of Src into Dst, creating Dst when needed and
    ''' overwriting existing files. Recursive results are not checked directly. A failure anywhere
    ''' sets blnRepExp, which makes the remaining calls return False at once and the top-level call
    ''' return False.
    ''' </summary>
    Public Function copyDirectory(ByVal Src As String, ByVal Dst As String) As Boolean
        Dim entries() As String
        Dim entry As String
        Try
            If blnRepExp Then
                Return False
            End If
            ' Adding the separator lets Dst & file name form a child path, so "E:\New" plus
            ' "a.txt" becomes "E:\New\a.txt".
            If Not Dst.EndsWith(Path.DirectorySeparatorChar) Then
                Dst &= Path.DirectorySeparatorChar
            End If
            If Not Directory.Exists(Dst) Then
                Directory.CreateDirectory(Dst)
            End If

            entries = Directory.GetFileSystemEntries(Src)
            For Each entry In entries
                If Directory.Exists(entry) Then
                    copyDirectory(entry, Dst & Path.GetFileName(entry))
                Else
                    ' A read-only target file would make File.Copy with overwrite fail, so its
                    ' attributes are reset first.
                    If File.Exists(Dst & Path.GetFileName(entry)) Then File.SetAttributes(Dst & Path.GetFileName(entry), FileAttributes.Normal)
                    File.Copy(entry, Dst & Path.GetFileName(entry), True)
                End If
            Next
        Catch ex As Exception
            blnRepExp = True
            Return False
        Finally
            ' On the normal path the result is set here: True unless some nested call set the
            ' flag.
            If blnRepExp Then
                copyDirectory = False
            Else
                copyDirectory = True
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens the folder picker, owned by this form. In modes 1 and 3 the text box takes whatever
    ''' comes back, and OK is enabled only for a non-empty choice. In mode 2 a cancelled pick, which
    ''' returns an empty string, keeps the current location.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim hwndOwner As Integer
        Try
            hwndOwner = Me.Handle.ToInt32

            If OperMode = 1 OrElse OperMode = 3 Then

                txtLoc.Text = modBrowseFolder.BrowseForFolder(hwndOwner, strDPETitle, False, True) ' getting the selected folder in string variable
                txtLoc.ToolTip = txtLoc.Text
                If txtLoc.Text.Trim = "" Then   ' if no folder selected nothing to do
                    btnOk.Enabled = False
                Else
                    btnOk.Enabled = True
                End If
            ElseIf OperMode = 2 Then
                ' The TextBox serves only to hold the picked path for a moment.
                Dim temPath As New TextBox

                temPath.Text = modBrowseFolder.BrowseForFolder(hwndOwner, strDPETitle, False, True)
                If temPath.Text.Trim <> "" Then
                    txtLoc.Text = temPath.Text.Trim
                    txtLoc.ToolTip = txtLoc.Text
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the data folder on disk and then removes the row from tbRep. A
    ''' result of OK tells the caller the table changed.
    ''' </summary>
    Private Sub btnRmvRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRmvRep.Click
        Dim wait As WaitDialogForm

        Try
            If XtraMessageBox.Show(Message("A241"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Application.DoEvents()
                wait = New WaitDialogForm("", "Deleting repository." & vbCrLf & "This may take some time. Please wait...", New Size(300, 80))
                ' Only the "Melranex Data" folder under the location is removed. The chosen folder
                ' itself and anything else in it remain.
                DeleteFolderRep(dtCurrRow.Item("LOCATION") & "\Melranex Data")
                wait.Dispose()
                ' The row is removed even if some files could not be deleted, since
                ' DeleteFolderRep swallows all errors.
                dsRep.Tables("tbRep").Rows.Remove(dtCurrRow)
                Me.DialogResult = DialogResult.OK
            Else
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    
    ''' <summary>
    ''' Deletes dirName depth-first: subfolders first, then files with their attributes reset to
    ''' Normal so read-only ones can go, then the folder itself. Every exception is swallowed. If
    ''' any file remains, Directory.Delete fails and the folder stays without notice.
    ''' </summary>
    Private Sub DeleteFolderRep(ByVal dirName As String)
        Try
            Dim myDirectoryInfo As DirectoryInfo = New DirectoryInfo(dirName)
            Dim hasSubFolder As Boolean = False
            Dim subDirectories() As DirectoryInfo = myDirectoryInfo.GetDirectories()
            Dim myFileInfos() As FileInfo
            Dim i As Short
            For i = 0 To subDirectories.Length - 1
                DeleteFolderRep(subDirectories(i).FullName)
            Next
            myFileInfos = myDirectoryInfo.GetFiles
            For i = 0 To myFileInfos.Length - 1
                Try
                    myFileInfos(i).Attributes = FileAttributes.Normal
                    File.Delete(myFileInfos(i).FullName)
                Catch ex As Exception

                End Try
            Next
            If hasSubFolder = False Then
                myDirectoryInfo.Attributes = FileAttributes.Normal
                Directory.Delete(dirName)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
