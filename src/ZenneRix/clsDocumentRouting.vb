''' <summary>
''' Holds one document's name, path and size from the constructor and uses them to build single-row
''' DataTables and to mark the document as checked out in a Firebird database. checkOut takes the
''' ten characters after the path's last backslash as the file id. It passes that id to GetPath and
''' GetParentFolder. It then sets CHECKOUTFLG and CHECKOUTBY on the matching container row and
''' reuses the same command to read the parent folder's FOLDERNAME.
''' </summary>
Public Class clsDocumentRouting
    Private strDocumentName As String
    Private strDocumentPath As String
    Private intDocumentSize As Integer
    Public Sub New(ByVal DocumentName As String, ByVal DocumentPath As String, ByVal DocumentSize As Integer)
        strDocumentName = DocumentName
        strDocumentPath = DocumentPath
        intDocumentSize = DocumentSize
    End Sub
    Public Sub open()
        Try
            Dim dt As New System.Data.DataTable
            Dim dr(2) As Object
            ' Columns added by name alone are String-typed, so the integer size is stored as its
            ' text.
            dt.Columns.Add("FileName")
            dt.Columns.Add("path")
            dt.Columns.Add("size")
            dr(0) = strDocumentName
            dr(1) = strDocumentPath
            dr(2) = intDocumentSize
            dt.Rows.Add(dr)
        Catch ex As Exception
            ' Exceptions are swallowed here; the full text, including the stack trace, is shown
            ' only when Show_Error is True.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Public Sub checkOut()
        Dim dt As New System.Data.DataTable
        Dim secondLevelIds() As String 'data type string array
        ReDim secondLevelIds(2) 'size for holding 3 records i.e. 0,1,2
        Dim dr(2) As Object
        Dim fbCommand As FirebirdSql.Data.Firebird.FbCommand
        dt.Columns.Add("Name")
        dt.Columns.Add("Path")
        dt.Columns.Add("Size")
        dr(0) = strDocumentName
        dr(1) = strDocumentPath
        dr(2) = intDocumentSize
        dt.Rows.Add(dr)
        ' Substring(LastIndexOf("\") + 1, 10) picks the ten characters after the last backslash,
        ' e.g. "D:\store\AB12345678.dat" gives "AB12345678". If fewer than ten remain it throws
        ' ArgumentOutOfRangeException, and here that happens before the Try.
        Dim checkOutPath As String = GetPath(strDocumentPath.Substring(strDocumentPath.LastIndexOf("\") + 1, 10), dt.Rows(0).Item("Name"), 0, Nothing)
        secondLevelIds = checkOutPath.Split(">"c)
        'To update the record for checkout flag
        fbCommand = New FirebirdSql.Data.Firebird.FbCommand("Update container set CHECKOUTFLG='1',CHECKOUTBY =@CheckOutBy where fileid =@FileId", fbcon)
        Try
        fbCommand.Parameters.Add("@CheckOutBy", strUserId.Trim)
        fbCommand.Parameters.Add("@FileId", strDocumentPath.Substring(strDocumentPath.LastIndexOf("\") + 1, 10))
        fbCommand.ExecuteNonQuery()
        'To take out the data from dvmaindocuments and insert into maindocument
        Dim ParentId As String = GetParentFolder(strDocumentPath.Substring(strDocumentPath.LastIndexOf("\") + 1, 10), 0, Nothing)
        ' Clearing the parameters before reusing the command keeps @CheckOutBy and @FileId from
        ' being sent with the select.
        fbCommand.Parameters.Clear()
        fbCommand.CommandText = "select FOLDERNAME from FOLDERSTRUCTURE where FOLDERID =@FolderId"
        fbCommand.Parameters.Add("@FolderId", ParentId)
        ' ExecuteScalar returns the first column of the first row, converted implicitly to String.
        Dim ParentFolderName As String = fbCommand.ExecuteScalar
        Finally
            ' There is no Catch, so a failing update or select still reaches the caller, but the
            ' command is disposed first.
            fbCommand.Dispose()
        End Try
    End Sub
End Class
