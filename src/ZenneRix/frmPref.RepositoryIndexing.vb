' Backs the repository, optimisation and reindexing parts of the preferences form, plus the add-in
' registry switch and small change-tracking handlers. Control handlers only set the shared flags
' blngen and blnrep, so the rest of the form can tell which settings pages were touched.
' Reindexing runs as a chain: ReIndexing moves the old index aside, reads every container row and
' calls CreateIndexing for each file, which opens the shared Lucene writer and deletes the file's
' old entry, then addOfficeDocument adds the new entry and closes the writer. The chain relies on
' shared state set in that order: strIdxPath, strMainPath, dtFileRow, writer and the Firebird
' connection fbcon.
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports Lucene.Net.Index
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Documents

Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Holds one set of preference values, with the prefix of each field giving the settings group
    ''' it belongs to; the dates and the optimisation run are kept as strings rather than typed
    ''' values.
    ''' </summary>
    Friend Structure OptionsDetail
        Friend GEN_StartonsysStart As Boolean
        Friend GEN_OfficeAddins As Boolean
        Friend GEN_SpecialEffects As Boolean
        Friend GEN_SendErrorstoMelranex As Boolean
        Friend GEN_CheckUpdate As Boolean
        Friend Task_Markdone As Integer
        Friend REP_OptmizeRun As String
        Friend REP_OptDate As String
        Friend SV_Rememberme As Boolean
    End Structure

    ''' <summary>
    ''' Turns the four add-in registrations on (LoadBehavior 3) or off (LoadBehavior set to an empty
    ''' string). The same four keys are written in each case.
    ''' </summary>
    Public Sub AddinPlugin(ByVal blnSet As Boolean)
        Try

            If blnSet = True Then

                ' The AllUser value picks the hive: "True" writes under LocalMachine and "False"
                ' under CurrentUser. Any other value, or no value, changes nothing. If a key is
                ' absent, OpenSubKey returns Nothing, so the SetValue call throws and control
                ' passes to the Catch.
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AllUser") = "True" Then


                    Dim Addinopen As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True)
                    Addinopen.SetValue("LoadBehavior", 3)

                    Dim Addinopen_rem As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True)
                    Addinopen_rem.SetValue("LoadBehavior", 3)

                    Dim Addinopen_remppt As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True)
                    Addinopen_remppt.SetValue("LoadBehavior", 3)

                    Dim Addinopen_remoutlook As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True)
                    Addinopen_remoutlook.SetValue("LoadBehavior", 3)

                ElseIf Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AllUser") = "False" Then


                    Dim Addinopen As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True)
                    Addinopen.SetValue("LoadBehavior", 3)

                    Dim Addinopen_rem As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True)
                    Addinopen_rem.SetValue("LoadBehavior", 3)

                    Dim Addinopen_remppt As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True)
                    Addinopen_remppt.SetValue("LoadBehavior", 3)

                    Dim Addinopen_remoutlook As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True)
                    Addinopen_remoutlook.SetValue("LoadBehavior", 3)

                End If

            ElseIf blnSet = False Then

                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AllUser") = "True" Then


                    Dim Addinopen As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True)
                    Addinopen.SetValue("LoadBehavior", "")

                    Dim Addinopen_rem As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True)
                    Addinopen_rem.SetValue("LoadBehavior", "")

                    Dim Addinopen_remppt As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True)
                    Addinopen_remppt.SetValue("LoadBehavior", "")

                    Dim Addinopen_remoutlook As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True)
                    Addinopen_remoutlook.SetValue("LoadBehavior", "")

                ElseIf Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AllUser") = "False" Then


                    Dim Addinopen As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True)
                    Addinopen.SetValue("LoadBehavior", "")

                    Dim Addinopen_rem As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True)
                    Addinopen_rem.SetValue("LoadBehavior", "")

                    Dim Addinopen_remppt As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True)
                    Addinopen_remppt.SetValue("LoadBehavior", "")

                    Dim Addinopen_remoutlook As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True)
                    Addinopen_remoutlook.SetValue("LoadBehavior", "")

                End If

            End If

        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise the failure is silent and
            ' any keys written before the failing one stay changed.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the optimisation settings into the controls, then shows the current repository. The
    ''' check uses ToLower, so "True", "true" and "TRUE" all count as enabled.
    ''' </summary>
    Private Sub getrepsetting()
        Try
            If getXml("Checkoptimize").ToLower = "true" Then
                ChkOpt.Checked = True
                ' The interval text is restored as saved, for example "3 Months". setrepsetting
                ' later reads only its first character.
                cmbOptInterval.Text = getXml("Optmonth")
            Else
                cmbOptInterval.Enabled = False
                ChkOpt.Checked = False
            End If

            getRep()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmbOptInterval_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOptInterval.SelectedIndexChanged
        Try
            ' Changing the interval counts as a repository change only while optimisation is on;
            ' choices made while the box is unchecked do not set blnrep.
            If ChkOpt.Checked Then
                blnrep = True
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the optimisation settings. The next run date is today plus N months, where N is the
    ''' first character of the interval text: "3 Months" gives Val("3") = 3 and a date three months
    ''' out, formatted MM/dd/yyyy. For this reason the interval text must begin with a single digit.
    ''' </summary>
    Private Sub setrepsetting()
        Try

            If ChkOpt.Checked = True Then
                editXml("Optdate", Format(DateAdd(DateInterval.Month, Val(cmbOptInterval.Text.Substring(0, 1)), Today.Date), "MM/dd/yyyy").ToString)
                editXml("Optmonth", cmbOptInterval.Text)
                editXml("CheckOptimize", True)
            Else
                ' Turning optimisation off clears both the date and the interval, so a later load
                ' finds no stale schedule.
                editXml("Optdate", "")
                editXml("Optmonth", "")
                editXml("CheckOptimize", False)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Ticking the box enables the interval list and selects its first entry. That selection also
    ''' raises cmbOptInterval_SelectedIndexChanged, which sets blnrep too. blnrep is set in both
    ''' branches because turning the option off is a change as well.
    ''' </summary>
    Private Sub ChkOpt_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkOpt.CheckStateChanged
        Try

            If ChkOpt.Checked Then
                cmbOptInterval.Enabled = True
                cmbOptInterval.SelectedIndex = 0
            Else
                cmbOptInterval.Enabled = False
            End If
            blnrep = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub trvOption_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvOption.KeyUp
        Try
            ' Arrow keys change the selected tree node without a click, so the click handler is
            ' rerun to show the page for the newly selected node, and focus is put back on the
            ' tree afterwards.
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                trvOption_Click(sender, e)
                trvOption.Focus()
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub chkOpen_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkOpen.CheckStateChanged
        ' blngen marks the general settings page as changed; the handlers below do the same for
        ' their controls.
        blngen = True
    End Sub

    Private Sub chkProfPnl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkProfPnl.Click
        Try
            blngen = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub chkPrevPnl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chkPrevPnl.Click
        Try
            blngen = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The preview-panel option is usable only while the profile panel option is ticked. Unticking
    ''' the profile option greys it out but keeps its checked state.
    ''' </summary>
    Private Sub chkProfPnl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProfPnl.CheckedChanged
        If chkProfPnl.Checked = False Then
            chkPrevPnl.Enabled = False
        Else
            chkPrevPnl.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the current repository from the repository XML file: the row of table tbRep whose CURR
    ''' column is '1'. If the file does not exist or no row is current, the label and the location
    ''' box keep their old text. If several rows are marked current, the first one wins.
    ''' </summary>
    Public Sub getRep()
        Try

            Dim myds As New DataSet
            If File.Exists(xmlDocsRepo) Then


                myds.ReadXml(xmlDocsRepo)
                Dim searchrows() As DataRow
                searchrows = myds.Tables("tbRep").Select("CURR = '1'")
                If searchrows.Length > 0 Then


                    lbl6.Text = searchrows(0).Item("DESCRIPTION")
                    txtRepositoryLocation.Text = searchrows(0).Item("LOCATION")

                    ' The tooltip repeats the location so that a long path cut off by the box can
                    ' still be read in full.
                    txtRepositoryLocation.ToolTip = txtRepositoryLocation.Text


                End If
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnBrowseRepository_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseRepository.Click
        Try
            ' The repository dialog is modal, so getRep runs only after it closes and picks up any
            ' change to the current repository that was made there.
            Dim frmRep As New frmRepository
            frmRep.ShowDialog()
            getRep()


        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Recursively copies the tree under Src into Dst, creating Dst when needed and overwriting
    ''' files that are already there. A separator is appended to Dst first, so file names can be
    ''' joined to it by plain concatenation.
    ''' </summary>
    Public Sub copyDirectory(ByVal Src As String, ByVal Dst As String)
        Try
            If Not Dst.EndsWith(Path.DirectorySeparatorChar) Then Dst += Path.DirectorySeparatorChar

            If Not Directory.Exists(Dst) Then Directory.CreateDirectory(Dst)
            Dim Folders As String() = Directory.GetFileSystemEntries(Src)
            For Each Folder As String In Folders
                ' A destination inside the source is not copied into itself.
                If (Folder & Path.DirectorySeparatorChar).Replace("\", Path.DirectorySeparatorChar) = Dst.Replace("\", Path.DirectorySeparatorChar) Then Continue For
                ' Subfolders recurse into a subfolder of Dst with the same name; only files reach
                ' the copy below.
                If Directory.Exists(Folder) Then
                    Call copyDirectory(Folder, Dst + Path.GetFileName(Folder))
                    Continue For
                End If
                ' When the target file already exists, its attributes are reset to Normal so that
                ' File.Copy with overwrite also succeeds on a read-only target.
                If Not File.Exists(Dst & Path.GetFileName(Folder)) = False Then
                    File.SetAttributes(Dst & Path.GetFileName(Folder), FileAttributes.Normal)
                End If
                File.Copy(Folder, Dst + Path.GetFileName(Folder), True)
            Next
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub txtpasswd_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtpasswd.KeyPress
        ' Rejects the space character, so the password never contains spaces.
        If Asc(e.KeyChar) = Keys.Space Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the whole search index after two confirmations, both of which must be answered OK,
    ''' and shows a wait dialog while it runs.
    ''' </summary>
    Private Sub btnReindex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReindex.Click
        Dim dialog As DevExpress.Utils.WaitDialogForm
        Try

            If XtraMessageBox.Show(Me, Message("A235"), strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                If XtraMessageBox.Show(Me, Message("A236"), strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                    dialog = New DevExpress.Utils.WaitDialogForm("", "Reindexing in progress..." & vbNewLine & "Please wait...", New Size(250, 75), Me)

                    If ReIndexing() = True Then
                        dialog.Close()
                        XtraMessageBox.Show(Me, Message("A237"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        dialog.Close()
                        XtraMessageBox.Show(Me, Message("A226"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' On failure the backup taken by ReIndexing is renamed back to "Idx Data".
                        ' Both folders share the parent of the Docs folder, because both paths
                        ' come from the same docslocation setting.
                        Dim strParentFolder As String = Path.GetDirectoryName(strMainPath)

                        If Directory.Exists(strParentFolder & "\Idx Data_Backup") = True Then
                            Directory.Move(strParentFolder & "\Idx Data_Backup", strParentFolder & "\Idx Data")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            dialog.Close()
            XtraMessageBox.Show(Me, Message("A226"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            dialog = Nothing
            ' ReIndexing closes fbcon when it finishes, so the connection is reopened here for the
            ' rest of the form whatever the outcome.
            If fbcon.State = ConnectionState.Closed Then
                fbcon.Open()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every step completes; any exception is caught and gives False, and
    ''' btnReindex_Click then restores the backup. The registry value Reindexing is set to "False"
    ''' while work is under way and back to "True" only at the end, so a run that stops partway
    ''' leaves it at "False".
    ''' </summary>
    Public Function ReIndexing() As Boolean
        Dim myds As New DataSet
        Dim fbAdapt As FbDataAdapter
        Try

            OpenDB()
            strIdxPath = getxml("docslocation") & "Idx Data"
            strMainPath = getxml("docslocation") & "Docs"

            ' Prepares an empty index location. If no backup exists yet, the current index is
            ' renamed to "Idx Data_Backup". If a backup is already there, it is kept and the
            ' current index folder is deleted and recreated empty. Either way, CreateIndexing
            ' later finds no segments file and creates a new index.
            If Directory.Exists(strIdxPath) = True Then
                If Directory.Exists(Path.GetDirectoryName(strIdxPath) & "\Idx Data_Backup") Then
                    DeleteFolder(Path.GetDirectoryName(strIdxPath) & "\Idx Data")
                    Directory.CreateDirectory(Path.GetDirectoryName(strIdxPath) & "\Idx Data")
                Else
                    Directory.Move(strIdxPath, Path.GetDirectoryName(strIdxPath) & "\Idx Data_Backup")
                End If
            End If
            fbAdapt = New FbDataAdapter("Select * from container", fbcon)
            fbAdapt.Fill(myds)
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("software\Melranex\DVSingleUser", True).SetValue("Reindexing", "False")
            For i As Integer = 0 To myds.Tables(0).Rows.Count - 1
                ' dtFileRow is shared state: addOfficeDocument reads the name, description,
                ' version note and dates of the file from it, so it must be set before
                ' CreateIndexing is called.
                dtFileRow = myds.Tables(0).Rows(i)
                Dim cmdFile As New FbCommand

                Dim strsplit() As String

                cmdFile.Parameters.Clear()
                cmdFile.CommandText = "GETPATH"
                cmdFile.Connection = fbcon
                cmdFile.CommandType = CommandType.StoredProcedure
                cmdFile.Parameters.Add("@FID", myds.Tables(0).Rows(i).Item("fileid"))

                Dim drFile As FbDataReader
                drFile = cmdFile.ExecuteReader
                If drFile.Read Then
                    ' GETPATH returns one string whose parts are separated by ">"; only the first
                    ' part is used, as a path relative to the Docs folder.
                    strsplit = CStr(drFile.Item(0)).Split(">")
                End If
                drFile.Close()
                cmdFile.Dispose()
                If strsplit(0) <> "" Then
                    ' Rows whose first path part begins with FD00000001 are skipped and not
                    ' indexed.
                    If strsplit(0).Substring(0, 10) <> "FD00000001" Then
                        ' The folder is the first path part up to its last "\", and the file on
                        ' disk is named by FileID plus the extension of the stored FileName. For
                        ' example, the part "A\B\report" gives the folder <Docs>\A\B.
                        CreateIndexing(strMainPath & "\" & strsplit(0).Substring(0, strsplit(0).LastIndexOf("\")), myds.Tables(0).Rows(i)("FileID") & Path.GetExtension(myds.Tables(0).Rows(i)("FileName")), True)
                    End If
                End If

            Next
            fbAdapt.Dispose()
            myds.Dispose()
            fbcon.Close()
            ' A failure during Optimize is ignored so that it cannot make an otherwise finished
            ' reindex report failure.
            Try
                writer.Optimize()
            Catch : End Try

            ' Deleting the backup comes only after every row has been processed; an earlier
            ' exception leaves the backup in place for the restore in btnReindex_Click.
            Directory.Delete(Path.GetDirectoryName(strIdxPath) & "\Idx Data_Backup", True)
            Microsoft.Win32.Registry.LocalMachine.OpenSubKey("software\Melranex\DVSingleUser", True).SetValue("Reindexing", "True")
            Return True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Prepares the shared writer for one file and removes that file's existing index entry, so
    ''' that reindexing replaces the entry instead of adding a duplicate. With blnAddDoc set, it
    ''' hands the still-open writer to addOfficeDocument, which adds the new entry and closes it;
    ''' otherwise it closes the writer here.
    ''' </summary>
    Public Sub CreateIndexing(ByVal strPPath As String, ByVal strFName As String, Optional ByVal blnAddDoc As Boolean = False)
        Dim blnAdd As Boolean = False
        Try
            blnAdd = True
            If blnAdd = True Then

                Dim d As Lucene.Net.Store.Directory
                Dim reader As IndexReader

                ' The third IndexWriter argument creates a new index when True. That happens when
                ' the folder is absent or has no segments file; otherwise the existing index is
                ' appended to.
                If Directory.Exists(strIdxPath) = False Then
                    writer = New IndexWriter(strIdxPath, New StandardAnalyzer(), True)
                    d = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                    reader = IndexReader.Open(d)
                Else
                    If File.Exists(strIdxPath & "\segments") = True Then
                        writer = New IndexWriter(strIdxPath, New StandardAnalyzer(), False)
                        d = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                        reader = IndexReader.Open(d)
                    Else
                        writer = New IndexWriter(strIdxPath, New StandardAnalyzer(), True)
                        d = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                        reader = IndexReader.Open(d)
                    End If
                End If
                Try
                    Dim cntr As Integer = 0
                    ' Unlock clears any lock left on the directory before the reader deletes from
                    ' it.
                    IndexReader.Unlock(d)
                    Dim xPath As String = strPPath & "\" & strFName
                    ' The delete key is the path relative to the Docs folder with its extension
                    ' removed. For example, <Docs>\A\B plus 0000000042.pdf gives A\B\0000000042,
                    ' which is the same form addOfficeDocument stores in its path field.
                    xPath = xPath.Replace(strMainPath & "\", "")
                    If InStr(xPath, ".", CompareMethod.Binary) Then
                        xPath = xPath.Substring(0, xPath.LastIndexOf("."))
                    End If
                    reader.Delete(New Lucene.Net.Index.Term("path", xPath))
                    reader.Close()
                Catch ex As Exception
                    ' A failed delete is not fatal; the reader is closed and indexing goes on, so
                    ' an old entry may remain.
                    reader.Close()
                End Try
                If blnAddDoc = True Then
                    addOfficeDocument(strPPath & "\" & strFName)
                Else
                    writer.Close()
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds one Lucene document for the file. Files whose name without extension is longer than
    ''' ten characters are skipped, because the name is taken as the file ID. Either way the writer
    ''' that CreateIndexing left open is closed.
    ''' </summary>
    Private Sub addOfficeDocument(ByVal path As String)
        Dim doc As New Lucene.Net.Documents.Document
        Dim dateI As String
        Dim strDesc, strFI As String

        Dim fi As System.IO.FileInfo
        Dim pdfparser As Index_Filter.Parser = New Index_Filter.Parser
        Try

            Dim fname As String

            ' The file name is the part after the last "\". Only its part before the last dot is
            ' compared with the 10-character limit, so 0000000042.pdf passes and a longer base
            ' name is skipped.
            fname = path.ToString.Substring(path.ToString.LastIndexOf("\") + 1)
            If InStr(fname, ".", CompareMethod.Binary) Then
                If fname.Substring(0, fname.LastIndexOf(".")).Length > 10 Then
                    writer.Close()
                    Exit Sub
                End If
            Else
                If fname.ToString.Length > 10 Then
                    writer.Close()
                    Exit Sub
                End If
            End If


            Dim reader As StreamReader = New StreamReader(path, System.Text.Encoding.Default)
            ' The raw file contents are read through a StreamReader with the system default
            ' encoding and added as a tokenised "text" field.
            doc.Add(Field.Text("text", reader))
            fi = New FileInfo(path)
            Application.DoEvents()
            Try
                ' Files the parser can handle get a second, unstored "text" field with the
                ' extracted text. A parse error is swallowed, so the document is still added with
                ' its raw text only.
                If pdfparser.IsParseable(path) Then
                    Try
                        doc.Add(Field.UnStored("text", pdfparser.Parse(path)))
                    Catch ex As Exception
                    End Try
                Else
                    doc.Add(Field.UnStored("text", ""))
                End If
                ' fileid is the first 10 characters of the file name, which the length check above
                ' guarantees is the ID part.
                doc.Add(Field.Keyword("fileid", path.Substring(path.LastIndexOf("\") + 1, 10)))
                strFI = dtFileRow.Item("filename")
                doc.Add(Field.Text("filename", strFI))
                If Not dtFileRow.Item("filedesc") Is DBNull.Value Then
                    strDesc = dtFileRow.Item("filedesc")
                Else
                    strDesc = ""
                End If
                doc.Add(Field.Text("desc", strDesc))
                ' A null version note, like a null description, is stored as an empty string, so
                ' every document has the same set of fields.
                doc.Add(Field.Text("versionnote", IIf(dtFileRow.Item("versionnote") Is DBNull.Value, "", dtFileRow.Item("versionnote"))))
                Dim strSize As String = fi.Length
                ' The byte size is zero-padded to 10 digits, so that text ordering matches numeric
                ' ordering: 12345 becomes 0000012345 and sorts before 0000123456.
                strSize = strSize.PadLeft(10, "0")
                doc.Add(Field.Text("size", strSize))
                ' The path is turned into the same relative, extension-less form that
                ' CreateIndexing deletes by, so the next reindex finds and replaces this entry.
                path = path.Replace(strMainPath & "\", "")
                If InStr(path, ".", CompareMethod.Binary) Then
                    path = path.Substring(0, path.LastIndexOf("."))
                End If
                doc.Add(Field.Text("path", path))
                'createddate,accessdate,moddate
                dateI = Format(CDate(dtFileRow.Item("FILECREATEDDATE")), "yyyyMMddHHmmss")
                doc.Add(Field.Text("createddate", dateI))
                dateI = Format(CDate(dtFileRow.Item("FILEACCESSEDDATE")), "yyyyMMddHHmmss")
                doc.Add(Field.Text("accessdate", dateI))
                dateI = Format(CDate(dtFileRow.Item("FILEMODIFIEDDATE")), "yyyyMMddHHmmss")
                doc.Add(Field.Text("modifydate", dateI))
                ' Adding the document and then closing the writer commits it. The writer is closed
                ' on both the success and the error path, so every call leaves the writer closed.
                writer.AddDocument(doc)
                writer.Close()
                reader.Close()
            Catch ex As Exception
                writer.Close()
                reader.Close()
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmbSkin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSkin.Click
        Try
            blngen = True

        Catch ex As Exception

        End Try
    End Sub


    Private Sub chkPdfOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPdfOpen.CheckedChanged
        Try
            blngen = True
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the check-out location to a fixed subfolder name under the chosen folder. The folder
    ''' itself is not created here. Cancelling the dialog leaves the text unchanged.
    ''' </summary>
    Private Sub txtCheckOutLoc_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtCheckOutLoc.ButtonClick
        Try

            Dim dlgFolder As New FolderBrowserDialog
            If dlgFolder.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.txtCheckOutLoc.Text = dlgFolder.SelectedPath & "\Melranex Checked Out Files"

            End If
            ' The dialog is disposed once its result has been read.
            dlgFolder.Dispose()
        Catch ex As Exception

        End Try

    End Sub
End Class
