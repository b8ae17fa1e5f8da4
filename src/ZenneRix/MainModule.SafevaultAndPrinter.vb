' Gives the vault and the PDF printer their shared steps. SafeLogin guards access: it asks for a
' first master password when the setting table holds no login string, and otherwise it shows the
' login form. Export_SafeInfo and Print_SafeInfo load a category's item values from Firebird,
' decode each value with PassFile and bind them to rptSafeInfo1 for an XLS file or a preview. The
' cdi printer handlers work as a pair: StartDocPost asks for a name and a target folder and sets
' blnPDF, strPdfFilepath, strPdfFolderpath and blnOpendialog, which EndDocPost reads to rename the
' printed Dv.pdf in the temp folder and pass it to frmAddFileFolder. IsTrialPeriodExpired keeps an
' encrypted install date and flag under a LocalMachine registry key to count down a 30-day period.
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports DevelopDotNet.Compression
Imports FirebirdSql.Data.Firebird
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Reflection
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports System.Security.Cryptography
Partial Module MainModule
    ''' <summary>
    ''' Returns True at once when blnLoginFlag is already set. Otherwise the result is blnLoginFlag
    ''' as frmLogin leaves it. The result stays False on the first-password path, when blnSafeFirst
    ''' is set, or when an error occurs.
    ''' </summary>
    Public Function SafeLogin() As Boolean
        Try
            If blnLoginFlag = True Then
                SafeLogin = True
                Exit Function
            End If
            Dim fbcmd As New FbCommand("select loginstring from setting", fbcon)
            ' Appending "" turns a DBNull or Nothing scalar into an empty string, so a missing
            ' setting row and an empty login string both lead to the first-password branch.
            Dim strloginstring As String = CStr(fbcmd.ExecuteScalar & "")
            If strloginstring = "" Then
                Dim obj As New frmPassword
                XtraMessageBox.Show(objMain, Message("A107") & vbNewLine + Message("A108") & vbNewLine + vbNewLine + Message("A109") & vbNewLine + Message("A110") & vbNewLine + vbNewLine + Message("A111") & vbNewLine + Message("A123") & vbNewLine + Message("A124"), strDPETitle + " - Safevault", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' The current-password row is hidden, every control below it moves up 30 pixels
                ' and the form shrinks to match, so the same frmPassword serves for setting the
                ' first password.
                obj.lblCurrPass.Visible = False
                obj.txtCurrPass.Visible = False
                obj.Size() = New System.Drawing.Size(428, 272)
                obj.grpPassword.Size() = New System.Drawing.Size(408, 201)
                obj.lblMasterPass.Location() = New Point(obj.lblMasterPass.Location.X, (obj.lblMasterPass.Location.Y - 30))
                obj.lblConfirmMpass.Location() = New Point(obj.lblConfirmMpass.Location.X, (obj.lblConfirmMpass.Location.Y - 30))
                obj.txtCPassword.Location() = New Point(obj.txtCPassword.Location.X, (obj.txtCPassword.Location.Y - 30))
                obj.txtNPassword.Location() = New Point(obj.txtNPassword.Location.X, (obj.txtNPassword.Location.Y - 30))
                obj.grpline.Location() = New Point(obj.grpline.Location.X, (obj.grpline.Location.Y - 30))
                obj.txtAnswer.Location() = New Point(obj.txtAnswer.Location.X, (obj.txtAnswer.Location.Y - 30))
                obj.txtQuestion.Location() = New Point(obj.txtQuestion.Location.X, (obj.txtQuestion.Location.Y - 30))
                obj.lblAnswer.Location() = New Point(obj.lblAnswer.Location.X, (obj.lblAnswer.Location.Y - 30))
                obj.lblquestion.Location() = New Point(obj.lblquestion.Location.X, (obj.lblquestion.Location.Y - 30))
                obj.lblNote.Location() = New Point(obj.lblNote.Location.X, (obj.lblNote.Location.Y - 30))
                obj.btnCancel.Location() = New Point(obj.btnCancel.Location.X, (obj.btnCancel.Location.Y - 30))
                obj.btnOk.Location() = New Point(obj.btnOk.Location.X, (obj.btnOk.Location.Y - 30))
                obj.ChkRecovery.Location() = New Point(obj.ChkRecovery.Location.X, (obj.ChkRecovery.Location.Y - 30))
                ' blnPDF is True while the print-to-PDF save dialog from cdi_StartDocPost is open,
                ' so this form is made topmost to stay above that dialog.
                If blnPDF Then
                    obj.TopMost = True
                End If
                obj.ShowDialog()
            Else
                ' When blnSafeFirst is set, no login form is shown and the function returns False.
                If blnSafeFirst = False Then
                    Dim obj As New frmLogin
                    If blnPDF Then
                        obj.TopMost = True
                    End If

                    obj.ShowDialog()
                    SafeLogin = blnLoginFlag
                Else
                    Exit Function
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes one category's items to path\catname.xls and creates the folder first. Rows are
    ''' ordered by the detail serial number and grouped by CATITEMID, so each stored entry forms its
    ''' own group.
    ''' </summary>
    Public Sub Export_SafeInfo(ByVal catid As String, ByVal catname As String, ByVal path As String)
        Dim ds As DataSet = New DataSet()
        Dim da As FbDataAdapter
        Dim report2 As rptSafeInfo1 = New rptSafeInfo1
        Dim groupField As DevExpress.XtraReports.UI.GroupField
        Try
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
            Dim strsql As String = "select c.catitemid,ct.catname,c.itemvalue,cd.itemname,cd.hiddenflag from categoryitemvalue c,categorydetail cd,category ct where c.itemid=cd.itemid and ct.catid=cd.catid and c.catid=@catid  Order by cd.srno "
            da = New FbDataAdapter(strsql, fbcon)
            da.SelectCommand.Parameters.Add(New FbParameter("@catid", catid))
            da.Fill(ds, "Safeinfo")
            Dim count As Integer
            For count = 0 To ds.Tables(0).Rows.Count - 1
                ' Column 2 is itemvalue, and each stored value goes through PassFile with False
                ' before binding, so the report shows the decoded value.
                ds.Tables(0).Rows(count)(2) = PassFile(CStr(ds.Tables(0).Rows(count)(2)), False, "")
            Next
            groupField = New DevExpress.XtraReports.UI.GroupField
            groupField.FieldName = "CATITEMID"
            report2.GroupHeader1.GroupFields.Add(groupField)
            report2.lblDate.Text = Date.Now.ToLongDateString
            report2.lblCatname.DataBindings.Add("Text", ds, "Safeinfo.CATNAME")
            report2.lblItemname.DataBindings.Add("Text", ds, "Safeinfo.ITEMNAME")
            report2.lblItemValue.DataBindings.Add("Text", ds, "Safeinfo.ITEMVALUE")
            report2.lblCatitemid.DataBindings.Add("Text", ds, "Safeinfo.CATITEMID")
            report2.DataSource = ds.Tables(0)
            report2.lblDocsFooter.Text = strDPETitle
            ' CreateDocument must run before ExportToXls so the printing system holds the rendered
            ' pages to export.
            report2.CreateDocument()
            ' Characters not allowed in file names are replaced by "_" in the category name
            ' before it is used as the file name.
            report2.PrintingSystem.ExportToXls(path & "\" & String.Join("_", catname.Split(System.IO.Path.GetInvalidFileNameChars())) & ".xls")
            Application.DoEvents()
        Catch ex As Exception
            ' With blnArchive set, the error is rethrown to the caller instead of shown. The
            ' Finally block still disposes the report, the adapter and the data set.
            If blnArchive Then
                Throw ex
            End If
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            report2.Dispose()
            If da IsNot Nothing Then da.Dispose()
            ds.Dispose()
            optimizeMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Flag 0 previews a single entry selected by CatItemId. Flag 1 previews a whole category
    ''' selected by catid, with one group per CATITEMID. Flag 2 builds no query.
    ''' </summary>
    Public Sub Print_SafeInfo(ByVal Flag As Short, ByVal catid As String, Optional ByVal CatItemId As String = "")
        Dim ds As DataSet = New DataSet()
        Dim da As FbDataAdapter
        Dim report2 As rptSafeInfo1 = New rptSafeInfo1
        Dim catgName As String
        Dim groupField As DevExpress.XtraReports.UI.GroupField
        Dim strsql As String
        Try
            If Flag = 0 Then
                strsql = "select c.catitemid,ct.catname,c.itemvalue,cd.itemname,cd.hiddenflag from categoryitemvalue c,categorydetail cd,category ct where c.itemid=cd.itemid and ct.catid=cd.catid and c.catitemid=@catitemid order by cd.srno"
            ElseIf Flag = 1 Then
                strsql = "select c.catitemid,ct.catname,c.itemvalue,cd.itemname,cd.hiddenflag from categoryitemvalue c,categorydetail cd,category ct where c.itemid=cd.itemid and ct.catid=cd.catid and c.catid=@catid  Order by cd.srno "
            ElseIf Flag = 2 Then

            End If

            da = New FbDataAdapter(strsql, fbcon)
            If Flag = 0 Then
                da.SelectCommand.Parameters.Add(New FbParameter("@catitemid", CatItemId))
            ElseIf Flag = 1 Then
                da.SelectCommand.Parameters.Add(New FbParameter("@catid", catid))
            End If
            Dim count As Integer
            da.Fill(ds, "Safeinfo")
            For count = 0 To ds.Tables(0).Rows.Count - 1
                ds.Tables(0).Rows(count)(2) = PassFile(CStr(ds.Tables(0).Rows(count)(2)), False, "")
            Next
            ' The window title comes from the category name in the first row, so an empty result
            ' raises an exception here, which the Catch block reports, and no preview is shown.
            catgName = CStr(ds.Tables(0).Rows(0)(1))
            If Flag <> 0 Then
                groupField = New DevExpress.XtraReports.UI.GroupField
                groupField.FieldName = "CATITEMID"
                report2.GroupHeader1.GroupFields.Add(groupField)
            End If
            report2.lblDate.Text = Date.Now.ToLongDateString
            report2.lblCatname.DataBindings.Add("Text", ds, "Safeinfo.CATNAME")
            report2.lblItemname.DataBindings.Add("Text", ds, "Safeinfo.ITEMNAME")
            report2.lblItemValue.DataBindings.Add("Text", ds, "Safeinfo.ITEMVALUE")
            report2.lblCatitemid.DataBindings.Add("Text", ds, "Safeinfo.CATITEMID")
            report2.DataSource = ds.Tables(0)
            report2.lblDocsFooter.Text = strDPETitle
            report2.PrintingSystem.PreviewFormEx.Icon = New Icon([Assembly].GetExecutingAssembly.GetManifestResourceStream(objMain.GetType, "AppIcon.ico"))
            report2.PrintingSystem.PreviewFormEx.Text = strDPETitle & " - " & catgName
            report2.ShowPreview()
            ' These settings are applied after ShowPreview is called. The width is the page width
            ' plus 40 pixels, so a page width of 850 gives an 890-pixel window.
            report2.PrintingSystem.PreviewFormEx.WindowState = FormWindowState.Normal
            report2.PrintingSystem.PreviewFormEx.Width = report2.PageWidth + 40
            report2.PrintingSystem.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            report2.PrintingSystem.PreviewFormEx.AutoScroll = False
            da.Dispose()
            ds.Dispose()
            optimizeMemory()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows frmRecoverPassword modally, and makes it topmost while a PDF save dialog is active.
    ''' </summary>
    Public Sub makeRecoveryDisk()
        Try
            Dim objRecover As New frmRecoverPassword
            If blnPDF Then
                objRecover.TopMost = True
            End If
            objRecover.ShowDialog()
            objRecover.Close()
            Application.DoEvents()
            objRecover = Nothing
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick a .prd file and returns its first line decoded by PassFile with the name
    ''' "Password Recover Disk.prd". The Finally block sets the result, so on a failure the function
    ''' returns whatever strline held at that point.
    ''' </summary>
    Public Function GetRecoveryDisk() As String
        Dim sfile As String
        Dim strline As String
        Dim objread As StreamReader
        Try
            Dim objopen As New OpenFileDialog
            'Opens File Dialog box
            With objopen
                .Title = "Password Recovery Disk"
                .Filter = "Password Recover Disk|*.prd"
                .CheckFileExists = True
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)        '<-- Set to Desktop
            End With

            'selects the path
            If objopen.ShowDialog() = DialogResult.OK Then
                sfile = objopen.FileName
            End If
            ' A cancelled dialog leaves sfile as Nothing, which equals "" in VB string comparison,
            ' so the function leaves here. The Finally block still runs and returns Nothing.
            If sfile = "" Then Exit Function
            objread = New StreamReader(sfile, False)
            strline = objread.ReadLine
            strline = PassFile(strline, False, "Password Recover Disk.prd")
            objread.Close()
            objopen.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            ' Closes the reader when an exception skipped the Close above. Closing a StreamReader
            ' a second time does no harm.
            If objread IsNot Nothing Then objread.Close()
            GetRecoveryDisk = strline
        End Try
    End Function
    ''' <summary>
    ''' Sets up the cdi PDF driver: it initialises the driver, enables the printer, points the
    ''' default output at the temp folder and starts event capture so the StartDocPost and
    ''' EndDocPost handlers receive jobs.
    ''' </summary>
    Public Sub InitializePrinter()
        Try
            cdi.PDFDriverInit("Melranex PDF")
            cdi.DriverInit("Melranex PDF")
            cdi.EnablePrinter("Example Licensee", "YOUR_ACTIVATION_CODE")
            cdi.FileNameOptionsEx = 147
            cdi.DefaultFileName = System.IO.Path.GetTempPath() & "abc.pdf"
            cdi.SetPrinterParamStr("Activation Error Title", "")
            cdi.SetPrinterParamStr("Activation Error Text", "")
            cdi.CaptureEvents(1)
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs whenever the driver raises EnabledPre. It re-enables the printer and resets the
    ''' configuration, and it makes the default output Dv.pdf in the temp folder, the name that
    ''' cdi_EndDocPost later moves and deletes.
    ''' </summary>
    Private Sub cdi_EnabledPre() Handles cdi.EnabledPre
        Try
            cdi.EnablePrinter("Example Licensee", "YOUR_ACTIVATION_CODE")
            cdi.CaptureEvents(1)
            cdi.SimPostscript = True
            cdi.SetDefaultConfig()
            cdi.SetPrinterParamStr("PSDisabled", "photoshp.exe|coreldrw.exe|illustrator.exe|AcroRd32.exe|acrobat.exe")
            ' GetTempPath already ends with a backslash, so this gives a doubled separator, the
            ' same form that EndDocPost uses when it checks for Dv.pdf.
            cdi.DefaultFileName = System.IO.Path.GetTempPath() & "\Dv.pdf"
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the driver finishes a job, and clears blnPDF first so later forms stop being
    ''' forced topmost. If the save dialog was accepted, Dv.pdf is renamed to the chosen name,
    ''' offered to frmAddFileFolder with the folder id from the dialog, and then deleted. If the
    ''' dialog was cancelled, Dv.pdf is only deleted.
    ''' </summary>
    Private Sub cdi_EndDocPost(ByVal JobID As Integer, ByVal hDC As Integer) Handles cdi.EndDocPost
        Try
            blnPDF = False
            If Not blnOpendialog Then
                Dim strFileName As String
                ' strPdfFilepath always lies in the temp folder, so the move source is the Dv.pdf
                ' named by DefaultFileName. File.Move throws if the target name already exists,
                ' so an older file of that name is deleted first.
                Dim strFolder As String = strPdfFilepath.Substring(0, strPdfFilepath.LastIndexOf("\"))
                strFileName = System.IO.Path.GetFileName(strPdfFilepath)
                ' The case-insensitive check skips the delete when the chosen name is Dv.pdf
                ' itself, so typing "dv" keeps the move source.
                If objFileSystem.FileExists(strPdfFilepath) AndAlso String.Compare(strPdfFilepath, strFolder & "\Dv.pdf", True) <> 0 Then
                    Kill(strPdfFilepath)
                End If
                System.IO.File.Move(strFolder & "\Dv.pdf", strPdfFilepath)
                Application.DoEvents()
                ' frmAddFileFolder receives the target folder id and a one-element list holding
                ' the renamed file. Once its dialog closes, the temp copy is deleted.
                fobjFile = New frmAddFileFolder(strPdfFolderpath, True)
                Dim arrFiles(0) As String
                arrFiles(0) = strPdfFilepath
                fobjFile.fillList(arrFiles)
                Application.DoEvents()
                fobjFile.ShowDialog()
                If objFileSystem.FileExists(strPdfFilepath) Then
                    Kill(strPdfFilepath)
                    Exit Sub
                End If
            ElseIf objFileSystem.FileExists(System.IO.Path.GetTempPath() & "\Dv.pdf") Then
                Kill(System.IO.Path.GetTempPath() & "\Dv.pdf")
            End If
        Catch ex As Exception
            ' A missing temp file is matched on the exception type.
            If TypeOf ex Is FileNotFoundException Then
                XtraMessageBox.Show(Message("A203"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            ' Whatever branch ran, including the error paths, both temp files are removed here.
            If objFileSystem.FileExists(strPdfFilepath) Then
                Kill(strPdfFilepath)
            End If
            If objFileSystem.FileExists(System.IO.Path.GetTempPath() & "\Dv.pdf") Then
                Kill(System.IO.Path.GetTempPath() & "\Dv.pdf")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs when a print job starts and shows frmOpenVault as a save dialog. The dialog is filled
    ''' with the document title minus its last extension, so "Report.docx" becomes "Report".
    ''' </summary>
    Private Sub cdi_StartDocPost(ByVal JobID As Integer, ByVal hDC As Integer) Handles cdi.StartDocPost
        Try
            Dim objOpen As New frmOpenVault(False)
            objOpen.blnscan = True
            objOpen.btnOk.Enabled = False
            objOpen.btnOk.Text = "Save"
            objOpen.txtpath1.Visible = True
            objOpen.txtpath1.Text = cdi.GetDocumentTitle(JobID)
            If InStr(objOpen.txtpath1.Text, ".") <> 0 Then
                objOpen.txtpath1.Text = cdi.GetDocumentTitle(JobID).Substring(0, cdi.GetDocumentTitle(JobID).LastIndexOf("."))
            End If
            objOpen.txtpath1.Properties.ReadOnly = False
            objOpen.TopMost = True
            ' blnPDF is set before ShowDialog, so forms shown while this dialog is open, such as
            ' those from SafeLogin and makeRecoveryDisk, are made topmost.
            blnPDF = True
            If objOpen.ShowDialog() = DialogResult.OK Then
                blnOpendialog = False
                Application.DoEvents()
                If InStr(objOpen.txtpath1.Text, ".") <> 0 Then
                    strPdfFilepath = cdi.GetDocumentTitle(JobID).Substring(0, cdi.GetDocumentTitle(JobID).LastIndexOf("."))
                Else
                    strPdfFilepath = cdi.GetDocumentTitle(JobID)
                End If
                ' The target is the temp folder plus the typed name, with ".pdf" added unless it
                ' was typed, e.g. "Invoice" becomes "<temp>\Invoice.pdf".
                If objOpen.txtpath1.Text.Trim().EndsWith(".pdf") Then
                    strPdfFilepath = System.IO.Path.GetTempPath() & "\" & objOpen.txtpath1.Text.Trim()
                Else
                    strPdfFilepath = System.IO.Path.GetTempPath() & "\" & objOpen.txtpath1.Text.Trim() & ".pdf"
                End If
                ' The strfolid from the dialog is kept for EndDocPost, which passes it to
                ' frmAddFileFolder as the target.
                strPdfFolderpath = objOpen.strfolid
            Else
                ' Cancelling sets blnOpendialog, so EndDocPost only deletes the printed file.
                blnOpendialog = True
            End If
            objOpen.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows frmoptimize when the Checkoptimize setting is "True" and today is on or after Optdate.
    ''' Optdate is read by position: characters 1–2 are the month, 4–5 the day and 7–10 the year.
    ''' Any separator character works, and a malformed value throws and is reported by the Catch
    ''' block.
    ''' </summary>
    Private Sub optimize1()
        Try
            If getXml("Checkoptimize") = "True" Then
                Dim month As Integer
                Dim day As Integer
                Dim year As Integer
                Dim stroptdate As String
                Dim datenow As Date
                stroptdate = getXml("Optdate")
                month = Mid(stroptdate, 1, 2)
                day = Mid(stroptdate, 4, 2)
                year = Mid(stroptdate, 7, 4)
                datenow = New DateTime(year, month, day)
                Dim objopt As frmoptimize
                If Today.Date >= datenow Then
                    objopt = New frmoptimize
                    objopt.ShowDialog()
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads the preview.jpg resource embedded beside the main form's type. On failure it shows the
    ''' error when Show_Error is set and returns Nothing.
    ''' </summary>
    Public Function SetNoPreviewImage() As Image
        Try
            Dim key = [Assembly].GetExecutingAssembly().GetName().Name.ToString()
            SetNoPreviewImage = Image.FromStream([Assembly].GetExecutingAssembly().GetManifestResourceStream(objMain.GetType(), "preview.jpg"))
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function
    ''' <summary>
    ''' Adds Path and Name columns to the shared copyTable. A second call throws, because columns
    ''' with those names already exist.
    ''' </summary>
    Private Sub ExportTable()
        copyTable.Columns.Add("Path")
        copyTable.Columns.Add("Name")
    End Sub
    ''' <summary>
    ''' Stores the install date as MM/dd/yyyy and a flag, both encrypted with the same
    ''' Encrypt/Decrypt arguments, under the SYSDK key. Only the flag value "FALSE" can give False.
    ''' Every other path returns True, including a missing key, a value that decrypts to Nothing and
    ''' any exception.
    ''' </summary>
    Public Function IsTrialPeriodExpired() As Boolean
        Try
            ' When the key is absent, it is created with today's date and the flag "TRUE".
            If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\SYSDK") Is Nothing Then
                Dim strInstallDate As String = Encrypt(Format(Today, "MM/dd/yyyy"), "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\SYSDK").SetValue("INSTALLDATE", strInstallDate)
                Dim flag As String
                flag = Encrypt("TRUE", "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\SYSDK").SetValue("INSTALLFLAG", flag)
                IsTrialPeriodExpired = True
            Else
                Dim mydate As String
                Dim STRFLAG As String
                mydate = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\SYSDK", False).GetValue("INSTALLDATE"))
                mydate = Decrypt(mydate, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                STRFLAG = CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\SYSDK", False).GetValue("INSTALLFLAG"))
                STRFLAG = Decrypt(STRFLAG, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                ' A Nothing result from either Decrypt call counts as expired.
                If mydate Is Nothing OrElse STRFLAG Is Nothing Then
                    IsTrialPeriodExpired = True
                    IsTrialPeriodExpired = True
                    Exit Function
                End If
                Dim month1 As Byte
                Dim day1 As Byte
                Dim year1 As Short
                If STRFLAG = "FALSE" Then
                    month1 = CByte(mydate.Substring(0, 2))
                    day1 = CByte(mydate.Substring(3, 2))
                    year1 = CShort(mydate.Substring(6, 4))
                    ' leftDays is the number of days from today to 30 days after the install date,
                    ' so installing 10 days ago gives 20. A value at or below 0 ends the period,
                    ' and so does a value above 31, which means a stored date in the future (5
                    ' days ahead gives 35). Either way the flag is rewritten to "TRUE", so later
                    ' calls stop at the flag check.
                    leftDays = CShort(DateDiff(DateInterval.Day, Today, New DateTime(year1, month1, day1, 0, 0, 0).AddDays(30)))
                    If leftDays <= 0 Or leftDays > 31 Then
                        Dim flag As String
                        flag = Encrypt("TRUE", "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\SYSDK").SetValue("INSTALLFLAG", flag)
                        IsTrialPeriodExpired = True
                    Else
                        IsTrialPeriodExpired = False
                    End If
                    Exit Function
                ElseIf STRFLAG = "TRUE" Then
                    IsTrialPeriodExpired = True
                    Exit Function
                Else
                    IsTrialPeriodExpired = True
                    Exit Function
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
            IsTrialPeriodExpired = True
        End Try
    End Function
End Module
