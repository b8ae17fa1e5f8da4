' Shows a confirmation dialog when a pasted file or folder meets a name already present in the
' target, and hands the user's choice back through shared state. The constructor stores the item
' key, the file/folder and source flags, and optionally the incoming size, date and a Firebird
' transaction. Load then calls Fillform, which queries the database, fills the labels and icons
' and sizes the form for one of four layouts. Each button sets strMsg and blnVersion (Yes and Yes
' All also set strVN), reactivates objMain and closes, so the caller reads these values after the
' dialog returns.
Imports FirebirdSql.Data.Firebird
Public Class frmCopy
    ''' <summary>
    ''' Key used by every query in Fillform: a recycle bin file_folderid, a container fileid or a
    ''' folderstructure folderid, depending on the two flags.
    ''' </summary>
    Private FileFolderID As String
    ''' <summary>
    ''' 0 selects the file layout; any other value selects the folder layout.
    ''' </summary>
    Private flgFileFolder As Short
    ''' <summary>
    ''' 0 reads the item from recyclebin; any other value reads it from container for files or
    ''' folderstructure for folders.
    ''' </summary>
    Private flgProcess As Short
    Private dblFileSize As Double
    ''' <summary>
    ''' Incoming file date as text, used only in the container file case; an empty value makes CDate
    ''' throw, and Fillform's Catch handles it.
    ''' </summary>
    Private ModifyDate As String
    ''' <summary>
    ''' Optional transaction passed to every command in Fillform, so the reads run inside the
    ''' caller's pending work.
    ''' </summary>
    Dim MyTrans As FirebirdSql.Data.Firebird.FbTransaction
    ''' <summary>
    ''' Version note handed back to the caller: the trimmed text when the first version option is
    ''' chosen, otherwise empty.
    ''' </summary>
    Public strVN As String
    ''' <summary>
    ''' Declared without a type, so it is an Object and the size comparisons and divisions on it are
    ''' late-bound; the recycle bin file case reuses it for both sizes in turn.
    ''' </summary>
    Public intExistFileSize

    Private Sub lblInfo1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo1.Click

    End Sub

    ''' <summary>
    ''' strMsg is reset first, so closing the window without a button leaves it empty.
    ''' </summary>
    Private Sub frmCopy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadApplicationIcon(Me)
        strMsg = ""
        Fillform()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel also clears blnVersion; DoEvents lets pending messages run after the main form is
        ' activated and before this dialog closes.
        strMsg = "Cancel"
        blnVersion = False
        objMain.Activate()
        System.Windows.Forms.Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        strMsg = "Yes"
        btnYes.Enabled = False
        ' Index 0 of the radio group means keep a version, and only then is the note read;
        ' otherwise strVN and blnVersion are cleared.
        If rbtnVersion.SelectedIndex = 0 Then
            strVN = txtVersionNote.Text.Trim
            blnVersion = True
        Else
            strVN = ""
            blnVersion = False
        End If
        objMain.Activate()
        System.Windows.Forms.Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub btnYesAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesAll.Click
        ' Same as Yes except for the value written to strMsg.
        strMsg = "Yes All"
        btnYesAll.Enabled = False
        If rbtnVersion.SelectedIndex = 0 Then
            strVN = txtVersionNote.Text.Trim
            blnVersion = True
        Else
            strVN = ""
            blnVersion = False
        End If
        objMain.Activate()
        System.Windows.Forms.Application.DoEvents()
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        ' No leaves strVN as it was and, unlike the other buttons, closes without calling
        ' DoEvents.
        strMsg = "No"
        btnNo.Enabled = False
        blnVersion = False
        objMain.Activate()
        Me.Close()
    End Sub
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Fields are set before InitializeComponent and are read only later, when Load runs Fillform;
    ''' the MyTrans parameter shadows the field, hence Me.
    ''' </summary>
    Public Sub New(ByVal aFileFolderID As String, ByVal aflgFileFolder As Short, ByVal aflgProcess As Short, Optional ByVal dblFsize As Double = 0, Optional ByVal MyTrans As FirebirdSql.Data.Firebird.FbTransaction = Nothing, Optional ByVal modifydate As String = "")
        FileFolderID = aFileFolderID
        flgFileFolder = aflgFileFolder
        flgProcess = aflgProcess
        dblFileSize = dblFsize
        Me.ModifyDate = modifydate
        If MyTrans Is Nothing Then
            Me.MyTrans = Nothing
        Else
            Me.MyTrans = MyTrans
        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Chooses a layout from flgFileFolder and flgProcess, reads names, sizes and dates from
    ''' Firebird and sets title, labels, icons, form height and button positions. An exception stops
    ''' the filling partway and is shown only when Show_Error is set.
    ''' </summary>
    Private Sub Fillform()


        Dim mycmd As FirebirdSql.Data.Firebird.FbCommand
        Dim myread, myread1 As FirebirdSql.Data.Firebird.FbDataReader
        Dim objIcon As clsGetIcon
        Try
            If flgFileFolder = 0 Then 'FILE
                objIcon = New clsGetIcon
                If flgProcess = 0 Then 'PASTE(from recyclebin)
                    ' In the recycle bin case this row fills lblDet3/lblDet4, and its parentid and
                    ' name are then used to find the matching file in container for
                    ' lblDet1/lblDet2.
                    mycmd = New FirebirdSql.Data.Firebird.FbCommand("select filefoldername,FILESIZE,CREATEDDATE,parentid,modifieddate from recyclebin where file_folderid =@FileFolderID", fbcon, Me.MyTrans)
                    mycmd.Parameters.Add("@FileFolderID", FileFolderID)
                    myread = mycmd.ExecuteReader
                    Do While myread.Read
                        ' Doubling '&' stops the label from treating it as a mnemonic prefix, so a
                        ' name like 'A&B' shows as written.
                        lblTitle.Text = "This folder already contains a file named '" & Replace(myread("filefoldername"), "&", "&&") & "'."

                        'check for extension
                        If InStr(myread("filefoldername"), ".") Then
                            imlImage.Images.Add(objIcon.GetDefaultIcon(myread("filefoldername").Substring(myread("filefoldername").LastIndexOf(".")), IconType.select_file, False))
                        Else
                            imlImage.Images.Add(objIcon.GetDefaultIcon("Dirgh", IconType.select_file, True))
                        End If
                        ' Sizes of 1048576 and up show as MB with two decimals, 1024 and up as
                        ' whole KB, smaller ones as bytes; e.g. 1572864 gives '1.50 MB', and 2560
                        ' gives 2.5, which CInt rounds to even as '2 KB'.
                        intExistFileSize = myread("filesize")
                        If intExistFileSize >= 1048576 Then
                            lblDet3.Text = FormatNumber((intExistFileSize / 1048576), 2) & " MB"
                        ElseIf intExistFileSize >= 1024 Then
                            lblDet3.Text = CInt((intExistFileSize / 1024)) & " KB"
                        Else
                            lblDet3.Text = CInt(intExistFileSize) & " Bytes"
                        End If

                        ' The pattern gives the weekday and month names, a two-digit day, a
                        ' four-digit year and 12-hour time with AM/PM.
                        lblDet4.Text = "modified: " & Format(myread("modifieddate"), "dddd, MMMM dd, yyyy, hh:mm tt")

                        ' Names match case-insensitively because both sides are upper-cased, and
                        ' only rows in the folder given by the recycle bin row's parentid count.
                        mycmd = New FirebirdSql.Data.Firebird.FbCommand("select filesize, filemodifieddate from container where folderid=@ParentID and upper(filename)=@FileName", fbcon, Me.MyTrans)
                        mycmd.Parameters.Add("@ParentID", myread("parentid"))
                        mycmd.Parameters.Add("@FileName", myread("filefoldername").ToUpper)
                        ' This second reader is opened while the outer one is still open, and it
                        ' is closed before the outer loop reads its next row.
                        myread1 = mycmd.ExecuteReader
                        Do While myread1.Read
                            intExistFileSize = myread1("filesize")
                            If intExistFileSize >= 1048576 Then
                                lblDet1.Text = FormatNumber((intExistFileSize / 1048576), 2) & " MB"
                            ElseIf intExistFileSize >= 1024 Then
                                lblDet1.Text = CInt((intExistFileSize / 1024)) & " KB"
                            Else
                                lblDet1.Text = CInt(intExistFileSize) & " Bytes"
                            End If
                            lblDet2.Text = "modified: " & Format(myread1("filemodifieddate"), "dddd, MMMM dd, yyyy, hh:mm tt")
                        Loop
                        myread1.Close()

                    Loop
                    myread.Close()
                    ' This layout hides the version controls, so no version choice is offered for
                    ' a file pasted from the recycle bin.
                    rbtnVersion.Visible = False
                    txtVersionNote.Visible = False
                    Label2.Visible = False
                    PanelControl1.Visible = False
                    Me.Height = 280
                    btnCancel.Top = 220
                    btnYes.Top = btnCancel.Top
                    btnYesAll.Top = btnCancel.Top
                    btnNo.Top = btnCancel.Top
                Else 'PASTE from container
                    ' Here lblDet1/lblDet2 come from the container row for FileFolderID, while
                    ' lblDet3/lblDet4 come from the size and date given to the constructor.
                    mycmd = New FirebirdSql.Data.Firebird.FbCommand("select FILENAME,FILESIZE,filemodifieddate,folderid from CONTAINER where fileid =@FileFolderID", fbcon, Me.MyTrans)
                    mycmd.Parameters.Add("@FileFolderID", FileFolderID)
                    myread = mycmd.ExecuteReader
                    Do While myread.Read
                        lblTitle.Text = "This folder already contains a file named '" & Replace(myread("filename"), "&", "&&") & "'."

                        'check for extension
                        If InStr(myread("filename"), ".") Then
                            imlImage.Images.Add(objIcon.GetDefaultIcon(myread("filename").Substring(myread("filename").LastIndexOf(".")), IconType.select_file, False))
                        Else
                            imlImage.Images.Add(objIcon.GetDefaultIcon("Dirgh", IconType.select_file, True))
                        End If
                        intExistFileSize = myread("filesize")
                        If intExistFileSize >= 1048576 Then
                            lblDet1.Text = FormatNumber((intExistFileSize / 1048576), 2) & " MB"
                        ElseIf intExistFileSize >= 1024 Then
                            lblDet1.Text = CInt((intExistFileSize / 1024)) & " KB"
                        Else
                            lblDet1.Text = CInt(intExistFileSize) & " Bytes"
                        End If


                        lblDet2.Text = "modified: " & Format(myread("filemodifieddate"), "dddd, MMMM dd, yyyy, hh:mm tt")
                        If dblFileSize >= 1048576 Then
                            lblDet3.Text = FormatNumber((dblFileSize / 1048576), 2) & " MB"
                        ElseIf dblFileSize >= 1024 Then
                            lblDet3.Text = CInt((dblFileSize / 1024)) & " KB"
                        Else
                            lblDet3.Text = CInt(dblFileSize) & " Bytes"
                        End If
                        ' ModifyDate is parsed with the current culture, the one the caller's
                        ' Date.ToString wrote it in.
                        lblDet4.Text = "modified: " & Format(CDate(ModifyDate), "dddd, MMMM dd, yyyy, hh:mm tt")
                    Loop
                    myread.Close()
                    Me.Height = 328
                    btnCancel.Top = 264
                    btnYes.Top = btnCancel.Top
                    btnYesAll.Top = btnCancel.Top
                    btnNo.Top = btnCancel.Top
                End If
                ' Index 2 is read after the loop has appended its icon; if no row was read and the
                ' list holds fewer than three images, Item throws and the Catch handles it.
                pbxImg1.Image = imlImage.Images.Item(2)
                pbxImg2.Image = imlImage.Images.Item(2)
                pbxcopy.Image = imlImage.Images.Item(0)
                objIcon = Nothing
                PanelControl1.Top = 185
                Me.Text = strDPETitle.Trim & " - Confirm File Replace"
                pnlFile.Visible = True
                pnlFolder.Visible = False
                myread.Close()
            Else 'FOLDER
                If flgProcess = 0 Then 'selected = recyclebin
                    ' ExecuteScalar returns the first column of the first row, and that name goes
                    ' straight into the title.
                    mycmd = New FirebirdSql.Data.Firebird.FbCommand("select filefoldername from recyclebin where file_folderid =@FileFolderID", fbcon, Me.MyTrans)
                    mycmd.Parameters.Add("@FileFolderID", FileFolderID)
                    lblTitle.Text = "This folder already contains a folder named '" & Replace(mycmd.ExecuteScalar, "&", "&&") & "'."
                    ' A folder from the recycle bin gets no version panel, so the form shrinks to
                    ' 240 with the buttons at 180.
                    PanelControl1.Visible = False
                    Me.Height = 240

                    btnCancel.Top = 180
                    btnYes.Top = btnCancel.Top
                    btnYesAll.Top = btnCancel.Top
                    btnNo.Top = btnCancel.Top
                Else 'selected from folderstructure
                    ' For a folder from folderstructure the version panel stays visible and moves
                    ' up to 120.
                    mycmd = New FirebirdSql.Data.Firebird.FbCommand("select foldername from folderstructure where folderid =@FileFolderID", fbcon, Me.MyTrans)
                    mycmd.Parameters.Add("@FileFolderID", FileFolderID)
                    lblTitle.Text = "This folder already contains a folder named '" & Replace(mycmd.ExecuteScalar, "&", "&&") & "'."
                    PanelControl1.Top = 120
                    Me.Height = 260

                    btnCancel.Top = 200
                    btnYes.Top = btnCancel.Top
                    btnYesAll.Top = btnCancel.Top
                    btnNo.Top = btnCancel.Top
                End If
                Me.Text = strDPETitle.Trim & " - Confirm Folder Replace"
                pbxcopy.Image = imlImage.Images.Item(1)
                pnlFile.Visible = False
                pnlFolder.Visible = True


            End If
        Catch ex As Exception
            ' Errors are shown only when the global Show_Error flag is on; either way the dialog
            ' still opens.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            mycmd.Dispose()
        End Try
    End Sub


    Private Sub rbtnVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnVersion.SelectedIndexChanged
        ' Keeps the note box in step with the Yes handlers, which read txtVersionNote only when
        ' index 0 is selected.
        If rbtnVersion.SelectedIndex = 0 Then
            txtVersionNote.Visible = True
            Label2.Visible = True
        Else
            txtVersionNote.Visible = False
            Label2.Visible = False
        End If
    End Sub
End Class
