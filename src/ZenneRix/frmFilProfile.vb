Imports Microsoft.Win32

Public Class frmFilProfile
    Public strflname As String
    Dim blnedit As Boolean = True
    Dim blnpop As Boolean = True
    Dim intpfid, intpfid1 As Integer
    Private cmbTemp, cmbtemp2 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim strNamepath As String
    Dim strOwner, strCreated, strFSize As String
    Dim dtpTemp As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Private spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents lkuptemp As New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

    Dim position As New Point
    Dim ds As New DataSet
    Dim dbAdapter As FirebirdSql.Data.Firebird.FbDataAdapter
    ''' <summary>
    ''' Stores the file's name, folder path, size text, creation text and owner for the Load
    ''' handler, which fills the labels from them.
    ''' </summary>
    Public Sub New(ByVal strname As String, ByVal strnmpath As String, ByVal strSz As String, ByVal strCr As String, ByVal strOWn As String)
        MyBase.New()
        InitializeComponent()
        strflname = strname
        strNamepath = strnmpath
        strFSize = strSz
        strCreated = strCr
        strOwner = strOWn
    End Sub
    Private Sub frmFilProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            MainModule.LoadApplicationIcon(Me)
            Dim ext As String
            Dim IconGet As New clsGetIcon
            ' The extension is taken from the last dot, so "report.tar.gz" gives ".gz". A name
            ' with no dot uses a fixed placeholder key for the lookups instead.
            If InStr(strflname, ".") > 0 Then
                ext = strflname.ToString.Substring(strflname.ToString.LastIndexOf("."))
            Else
                ext = "Norvatro"
            End If
            lblLoc.Text = strNamepath
            lblName.Text = strflname
            ' Returns Nothing when the registry has no description for the extension, which leaves
            ' the label blank.
            lblFile.Text = GetExtensionInfo(ext)
            ptLogo.Image = IconGet.GetDefaultIcon(ext, IconType.select_file, False).ToBitmap()
            ' The size string is converted implicitly to Long for ConvertSize. For example, "2048"
            ' shows as "2.00 KB  (2048  bytes)".
            lblbyte.Text = ConvertSize(strFSize) + "  (" + strFSize.ToString() + "  bytes)"
            lblCrt.Text = strCreated
        Catch ex As Exception
            ' Errors are shown only when MainModule.Show_Error is set; otherwise the form opens
            ' with whatever labels were already filled.
            If MainModule.Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Function ConvertSize(ByVal sSize As Long) As String
        ' if size < 1 kb then display size in bytes
        ' if size < 1 mb then display size in kb
        ' if size < 1 gb then display size in mb
        ' if size < 1 tb then display size in gb
        Try
            ' Each threshold is a power of 1024, and the size is divided by the matching power, so
            ' 1536 gives "1.50 KB". Sizes of 1 TB or more match no branch, and the function
            ' returns Nothing.
            If sSize < 1024 Then
                Return FormatNumber(sSize, 2, vbTrue) & " Bytes"

            ElseIf sSize < 1048576 Then
                Return FormatNumber(sSize / 1024, 2, vbTrue) & " KB"

            ElseIf sSize < 1073741824 Then
                Return FormatNumber(sSize / 1048576, 2, vbTrue) & " MB"

            ElseIf sSize < 1099511627776 Then
                Return FormatNumber(sSize / 1073741824, 2, vbTrue) & " GB"

            End If
        Catch ex As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function
    Function GetExtensionInfo(ByVal extension As String) As String
        Dim rkeyExt As RegistryKey
        Dim rkeyFile As RegistryKey
        'Find the file type
        rkeyExt = Registry.ClassesRoot.OpenSubKey(extension)
        If Not rkeyExt Is Nothing Then
            Dim strFileType As String = CType(rkeyExt.GetValue(""), String)
            rkeyExt.Close()
            ' In VB, Nothing compares equal to "", so both a missing and an empty default value
            ' stop the lookup here.
            If strFileType <> "" Then
                rkeyFile = Registry.ClassesRoot.OpenSubKey(strFileType)
                'Check if the file type exists
                If Not rkeyFile Is Nothing Then
                    'Get the description
                    Dim strDesc As String = CType(rkeyFile.GetValue(""), String)
                    rkeyFile.Close()
                    Return strDesc
                End If
            End If
        End If
    End Function
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Any exception raised while closing is ignored.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
End Class
