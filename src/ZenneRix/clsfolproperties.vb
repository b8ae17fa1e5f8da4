' Opens the property form frmFolProfile for a folder or file item chosen in the main window. The
' constructors store the item's path, name path, name, grid data row and tree node. folderexists
' decides from the prefix of the last path segment which of these the form receives. DR items are
' folders looked up in folderstructure, FL items are files whose name field becomes read-only when
' the focused grid row is checked out, and any other item gets both the row and the node.
Imports FirebirdSql.Data.Firebird
Imports System.IO
Imports System.Runtime.InteropServices
Public Class clsfolproperties
    Dim strItemPath, strItemNamePath, strItemName As String
    Dim dtRow As DataRow
    Dim setNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Public Sub New(ByVal strpath As String, ByVal strnamepath As String, Optional ByVal SNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing)
        strItemPath = strpath
        strItemNamePath = strnamepath
        setNode = SNode

    End Sub
    Public Sub New(ByVal strpath As String, ByVal strnamepath As String, ByVal strname As String, Optional ByVal myDataRow As DataRow = Nothing, Optional ByVal SNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing)
        strItemPath = strpath
        strItemNamePath = strnamepath
        strItemName = strname
        setNode = SNode
        '-- pass dataRow
        If Not myDataRow Is Nothing Then
            dtRow = myDataRow
        End If

    End Sub
    Public Sub folderexists(Optional ByVal index As Int16 = 0)
        Dim folderid As String
        Try
            Dim fbcmd As FbCommand
            ' Takes the text after the last backslash, and a path with no backslash is used whole;
            ' for example, C:\Root\DR0005 gives DR0005.
            Dim strfoldername As String = strItemPath.Substring(strItemPath.LastIndexOf("\") + 1)
            If strfoldername.StartsWith("DR") Then
                ' The folder id is found by the full path stored in folderheader and handed to the
                ' form through strTag; no match leaves it Nothing.
                fbcmd = New FbCommand("select folderid from folderstructure where folderheader=@folderheader", fbcon)
                fbcmd.Parameters.Add("@folderheader", strItemPath)
                folderid = fbcmd.ExecuteScalar
                Dim frm As New frmFolProfile(strItemPath, strItemNamePath, index, Nothing, setNode)
                frm.strTag = folderid
                frm.Show()
            ElseIf strfoldername.StartsWith("FL") Then
                Dim frm As New frmFolProfile(strItemPath, strItemNamePath, index, dtRow, Nothing)
                frm.strTag = strfoldername
                frm.strflname = strItemName
                '-- In case of File, if File is checkoutby other user then dont ablle to take changes
                If objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Check Out")) = "1" Then
                    frm.txtName.Properties.ReadOnly = True
                End If

                frm.Show()
            Else
                Dim frm As New frmFolProfile(strItemPath, strItemNamePath, index, dtRow, setNode)
                frm.strTag = strfoldername
                frm.Show()
            End If


        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
End Class
