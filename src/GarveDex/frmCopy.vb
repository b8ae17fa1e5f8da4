' Shows a confirmation dialog when a file being copied has the same name as a file already stored
' in the Firebird CONTAINER table. The constructor takes the incoming file's size and modification
' date. On load, fillForm reads the stored file's row through the shared FileId and connection
' fbcon, and shows both files' sizes and dates side by side with an icon. Each button writes the
' user's choice to shared variables strMsg, blnVersion and strVN and closes the form, so the
' caller reads them once the dialog returns.
Imports FirebirdSql.Data.Firebird

Public Class frmCopy
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Size in bytes of the incoming file, set by the constructor before Load runs fillForm.
    ''' </summary>
    Dim dblFileSize As Double
    ''' <summary>
    ''' Kept as text and parsed with CDate only when displayed, so it must be in a form CDate
    ''' accepts under the current culture.
    ''' </summary>
    Dim ModifyDate As String

    Private Sub frmCopy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fillForm()
    End Sub
    Public Sub fillForm()
        Dim objIcon As clsGetIcon
        Dim cmd As FbCommand
        Dim dr As FbDataReader
        Dim objBytes As Object
        Try
            objIcon = New clsGetIcon
            cmd = New FbCommand("select FILENAME,FILESIZE,filemodifieddate,folderid from CONTAINER where fileid = @fileid", fbcon)
            cmd.Parameters.Add(New FbParameter("@fileid", FileId))
            dr = cmd.ExecuteReader
            While dr.Read
                lblTitle.Text = "This folder already contains a file named '" & dr.Item("filename") & "'."
                ' The icon is looked up by the name's extension; a name with no dot has none.
                imlImage.Images.Add(objIcon.GetDefaultIcon(IO.Path.GetExtension(dr.Item("filename")), 0, False))
                objBytes = dr.Item("filesize")

                ' Sizes of 1048576 bytes or more show as megabytes with two decimals, sizes of
                ' 1024 or more as whole kilobytes, and anything smaller as bytes. For example,
                ' 1572864 gives 1.50 MB, and 2560 gives 2 KB because the Integer conversion rounds
                ' 2.5 to the even number.
                If objBytes >= 1048576 Then
                    lblOldBytes.Text = FormatNumber(objBytes / 1048576, 2) & " MB"
                ElseIf objBytes >= 1024 Then
                    lblOldBytes.Text = CType((objBytes / 1024), Integer) & " KB"
                Else
                    lblOldBytes.Text = CInt(objBytes) & " Bytes"
                End If
                lblOldTime.Text = "modified: " & Format(dr.Item("filemodifieddate"), "dddd, MMMM dd, yyyy, hh:mm tt")
                'show file information of coping file
                If dblFileSize >= 1024 * 1024 Then
                    lblNewBytes.Text = FormatNumber(dblFileSize / (1024 * 1024), 2) & " MB"
                ElseIf dblFileSize >= 1024 Then
                    lblNewBytes.Text = CType((dblFileSize / 1024), Integer) & " KB"
                Else
                    lblNewBytes.Text = CInt(dblFileSize) & " Bytes"
                End If
                lblNewTime.Text = "modified: " & Format(CDate(ModifyDate), "dddd, MMMM dd, yyyy, hh:mm tt")
            End While
            dr.Close()
            ' The icon added in the loop is read from index 1, and index 0 supplies pbxcopy. Both
            ' files show the same icon because they share a name and so an extension.
            pbxOld.Image = imlImage.Images(1)
            pbxNew.Image = imlImage.Images(1)
            pbxcopy.Image = imlImage.Images(0)
            Me.Text = strDPETitle.Trim & " - " & "Confirm File Replace"
        Catch ex As Exception
        Finally
            cmd.Dispose()
            dr = Nothing
            objBytes = Nothing
            objIcon = Nothing
        End Try
    End Sub
    Public Sub New(ByVal fileSize As Double, ByVal mdate As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        dblFileSize = fileSize
        ModifyDate = mdate
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Try
            strMsg = "Yes"
            ' Choosing index 0 stores the trimmed note in strVN and sets blnVersion; any other
            ' choice clears both.
            If rbtnVersion.SelectedIndex = 0 Then
                strVN = txtVersionNote.Text.Trim
                blnVersion = True
            Else
                strVN = String.Empty
                blnVersion = False
            End If
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnYesAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYesAll.Click
        Try
            ' Differs from btnYes_Click only in the strMsg value.
            strMsg = "Yes All"
            If rbtnVersion.SelectedIndex = 0 Then
                strVN = txtVersionNote.Text.Trim
                blnVersion = True
            Else
                strVN = String.Empty
                blnVersion = False
            End If
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Try
            ' No and Cancel clear blnVersion but leave strVN as it was.
            strMsg = "No"
            blnVersion = False
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            strMsg = "Cancel"
            blnVersion = False
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rbtnVersion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnVersion.SelectedIndexChanged
        ' The note box and its label are visible only for index 0, the one choice whose note
        ' btnYes and btnYesAll read.
        If rbtnVersion.SelectedIndex = 0 Then
            txtVersionNote.Visible = True
            lblVersion.Visible = True
        Else
            txtVersionNote.Visible = False
            lblVersion.Visible = False
        End If
    End Sub

End Class
