' Produces shell icons for file types, stamps state overlays on them, and reads the check-out
' state of a file from the container table. GetDefaultIcon asks shell32 for the icon registered
' for an extension, copies it into a managed Icon and frees the native handle, then passes it to
' CustomizeImage unless the mode is select_file. CustomizeImage draws an embedded overlay icon
' over the top-left 16 by 16 pixels of that image. On failure, a message appears only when
' Show_Error is set, and the function returns Nothing or False.
Imports FirebirdSql.Data.Firebird
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Public Class clsGetIcon
    ''' <summary>
    ''' The layout must match the native SHFILEINFO, with fixed-length inline strings, because
    ''' SHGetFileInfo fills it in place.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure
    Const SHGFI_ICON As Integer = &H100
    Const SHGFI_SMALLICON As Integer = &H1
    Const SHGFI_LARGEICON As Integer = &H0
    Const SHGFI_UseFileAttributes As Integer = &H10

    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Dim nIndex As Integer = 0
    Public Function GetDefaultIcon(ByVal extension As String, ByVal flgMode As Int16, Optional ByVal UseSmallIcon As Boolean = True) As Icon
        Try
            Dim hImg As IntPtr
            Dim shfi As New SHFILEINFO()
            shfi.szDisplayName = New String(ControlChars.NullChar, MAX_PATH)
            shfi.szTypeName = New String(ControlChars.NullChar, 80)
            If UseSmallIcon Then

                ' SHGFI_UseFileAttributes makes the shell resolve the icon from the extension
                ' alone, so no such file has to exist on disk.
                hImg = SHGetFileInfo(extension, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_SMALLICON Or SHGFI_UseFileAttributes)
            Else
                hImg = SHGetFileInfo(extension, 0, shfi, Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_LARGEICON Or SHGFI_UseFileAttributes)
            End If
            ' Cloning gives the returned Icon its own copy, which is why the shell's handle can be
            ' destroyed on the next line.
            GetDefaultIcon = CType(System.Drawing.Icon.FromHandle(shfi.hIcon).Clone(), Icon)
            DestroyIcon(shfi.hIcon)
            If flgMode <> IconType.select_file Then GetDefaultIcon = CustomizeImage(GetDefaultIcon, flgMode)
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function


    Public Function CustomizeImage(ByVal ExistingIcon As Icon, ByVal flgMode As Int16) As Icon
        Dim strOverlayName As String
        ' Any other value leaves strOverlayName unset, so loading the resource fails and Nothing is
        ' returned.
        If flgMode = IconType.Selectedcheck Then
            strOverlayName = "Checkout.ico"
        ElseIf flgMode = IconType.CheckoutOthers Then
            strOverlayName = "CheckbyOther.ico"
        ElseIf flgMode = 3 Then
            strOverlayName = "Route.ico"
        End If
        Try


            Dim mainAsm As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.ToString()
            ' The resource name is scoped to this class's namespace, so the .ico files must be
            ' embedded under that namespace.
            Dim resStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Me.GetType(), strOverlayName)
            Dim OverlayIcon As Icon = New Icon(resStream)
            Dim curBitDepth As Integer = Image.GetPixelFormatSize(Imaging.PixelFormat.Format32bppArgb)
            Dim myImage As Bitmap = ExistingIcon.ToBitmap()

            Dim g As Graphics = Graphics.FromImage(myImage)

            ' Unstretched drawing keeps the overlay at its own size in the top-left corner of the
            ' base image.
            g.DrawIconUnstretched(OverlayIcon, New Rectangle(0, 0, 16, 16))
            Dim hNewIcon As IntPtr = myImage.GetHicon
            ' The same clone-then-destroy order as in GetDefaultIcon lets the native handle from
            ' GetHicon be freed at once.
            CustomizeImage = CType(Icon.FromHandle(hNewIcon).Clone(), Icon)
            DestroyIcon(hNewIcon)
            g.Dispose()
            myImage.Dispose()
            OverlayIcon.Dispose()
            resStream.Dispose()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Function
    Public Function IsCheckOut(ByVal FileID As String) As Boolean
        Try
            Dim fbcmd As New FbCommand("select checkoutflg from container where fileid=@fileid", fbcon)
            fbcmd.Parameters.Add("@fileid", FileID)
            ' No row gives Nothing, which converts to 0 and yields False; a null flag fails the
            ' conversion, so the function also returns False.
            Dim checkout As Int16 = fbcmd.ExecuteScalar
            fbcmd.Dispose()
            If checkout = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function
    Public Function IsCheckOutbyMe(ByVal FileID As String) As Boolean
        Try
            Dim fbcmd As New FbCommand("select count(*) from container where   fileid=@fileid", fbcon)
            fbcmd.Parameters.Add("@fileid", FileID)
            ' True only when exactly one container row has this file id; zero rows or duplicates
            ' give False.
            Dim matchCount As Int16 = fbcmd.ExecuteScalar
            fbcmd.Dispose()
            If matchCount = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function
End Class
