' ComboItem pairs a display name with an id, and optionally a folder path; it shows the name in
' list controls and joins its fields with "@". clsGetIcon asks the Windows shell for the icon
' registered for a file extension. When a mode number is given, it draws a status icon from
' embedded resources onto that icon. It also reads a checkout flag from a Firebird table through
' the shared connection fbcon.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class ComboItem
    Private UserId As String
    Private UserName As String
    Private strFPath As String
    Public Sub New(ByVal NameArgument As String, ByVal Value As String)
        Me.UserName = NameArgument
        Me.UserId = Value
    End Sub
    ''' <summary>
    ''' With the two-argument constructor strFPath stays Nothing, so GetFileStruct gives "name@id@"
    ''' with an empty last field.
    ''' </summary>
    Public Sub New(ByVal FileName As String, ByVal FileId As String, ByVal FolderPath As String)
        Me.UserName = FileName
        Me.UserId = FileId
        Me.strFPath = FolderPath
    End Sub
    ''' <summary>
    ''' List controls call ToString, so the name is what appears while the id stays hidden.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.UserName
    End Function
    Public Function GetUserId() As String
        Return Me.UserId
    End Function
    Public Function GetName_Value()
        Return Me.UserName & "@" & Me.UserId
    End Function
    Public Function PropertyID() As String
        Return Me.UserName
    End Function
    Public Function PropertyValue() As String
        Return Me.UserId
    End Function

    Public Function GetFileStruct()
        Return Me.UserName & "@" & Me.UserId & "@" & Me.strFPath
    End Function
End Class
Public Class clsGetIcon


    ''' <summary>
    ''' These flags are distinct bits, so adding them below gives the same value as combining them
    ''' with Or.
    ''' </summary>
    Private Const SHGFI_ICON = &H100
    Private Const SHGFI_SMALLICON = &H1
    Private Const SHGFI_LARGEICON = &H0
    ''' <summary>
    ''' With this flag the shell resolves the icon from the extension alone, so no real file needs
    ''' to exist at that path.
    ''' </summary>
    Private Const SHGFI_UseFileAttributes = &H10

    ''' <summary>
    ''' The sequential layout and fixed 260- and 80-character buffers let the shell fill this
    ''' structure in place.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon 
        Public iIcon As Integer ' : icoIndex
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    Private nIndex As Object = 0
    Public Function GetDefaultIcon(ByVal extension As String, ByVal flgMode As Short, Optional ByVal UseSmallIcon As Boolean = True) As System.Drawing.Icon
        Dim oDefaultIcon As System.Drawing.Icon ' this will be returned
        Dim ImgHandle As IntPtr

        Dim oSHFILEINFO As New SHFILEINFO()

        oSHFILEINFO.szDisplayName = New String(Chr(0), 260)
        oSHFILEINFO.szTypeName = New String(Chr(0), 80)

        If UseSmallIcon Then
            ImgHandle = SHGetFileInfo(extension, 0, oSHFILEINFO, Marshal.SizeOf(oSHFILEINFO), SHGFI_ICON + SHGFI_SMALLICON + SHGFI_UseFileAttributes)
        Else
            ImgHandle = SHGetFileInfo(extension, 0, oSHFILEINFO, Marshal.SizeOf(oSHFILEINFO), SHGFI_ICON + SHGFI_LARGEICON + SHGFI_UseFileAttributes)
        End If
        ' The icon is built from the handle the shell wrote into the structure.
        oDefaultIcon = System.Drawing.Icon.FromHandle(oSHFILEINFO.hIcon)

        ' Mode 0 returns the plain shell icon; any other value goes through CustomizeImage.
        If flgMode <> 0 Then
            oDefaultIcon = CustomizeImage(oDefaultIcon, flgMode)
        End If
        Return oDefaultIcon
    End Function
    ''' <summary>
    ''' Modes 1, 2 and 3 pick an overlay resource, which is looked up by this type's namespace plus
    ''' the file name. Any failure, including an unmatched mode, is swallowed, and the function then
    ''' returns Nothing.
    ''' </summary>
    Public Function CustomizeImage(ByVal ExistingIcon As System.Drawing.Icon, ByVal flgMode As Short) As System.Drawing.Icon
        Dim sourceImg As String
        If flgMode = 1 Then
            sourceImg = "Checkout.ico"
        ElseIf flgMode = 2 Then
            sourceImg = "CheckbyOther.ico"
        ElseIf flgMode = 3 Then
            sourceImg = "Route.ico"
        End If
        Try
            Application.DoEvents()
            Dim Context As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString
            Dim mainIcon As System.Drawing.Icon = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType(), sourceImg))
            Image.GetPixelFormatSize(Imaging.PixelFormat.Format32bppArgb)
            Dim mainBmp As Bitmap = ExistingIcon.ToBitmap
            Dim g As Graphics = Graphics.FromImage(mainBmp)
            ' The overlay is drawn at the top left inside a 16 by 16 box, because &H10 equals 16.
            g.DrawIconUnstretched(mainIcon, New Rectangle(0, 0, SHGFI_UseFileAttributes, SHGFI_UseFileAttributes))
            CustomizeImage = System.Drawing.Icon.FromHandle(mainBmp.GetHicon)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the stored flag is 1. With no matching row the scalar is Nothing,
    ''' which converts to 0, so the result is False. An exception also yields the Boolean default,
    ''' False.
    ''' </summary>
    Public Function IsCheckOut(ByVal FileID As String) As Boolean
        Try
            Dim cmd As New FirebirdSql.Data.Firebird.FbCommand("select checkoutflg from container where fileid=@fileid", fbcon)
            cmd.Parameters.Add("@fileid", FileID)
            Dim checkoutflg As Short = CShort(cmd.ExecuteScalar)
            cmd.Dispose()
            If checkoutflg = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Sub New()
        Application.DoEvents()
    End Sub

End Class
