' Shows an about window. On load it reads a version string from a local-machine registry key and
' builds the about text around it. It also fills the licence labels from the registration state
' and fades the form in. Clicking the about label or the close button runs the same fade-out loop
' and closes the form. The opacity fields are shared by the fade-in and both fade-outs, and each
' loop resets dblOpacity first.
Imports System.Security.Cryptography
Imports Microsoft.Win32.Registry

Public Class frmAbout

#Region " Variables "
    Dim dblOpacity As Double
    Dim Max_Opacity As Integer = 1
    Dim i As Integer
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Framework generated code "
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

    End Sub
    Private Sub lblAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAbout.Click
        dblOpacity = 1
        ' From 1 down by 0.005 this sets about 200 opacity values before dblOpacity drops below 0 and
        ' the form closes.
        Do Until dblOpacity < 0
            Me.Opacity = dblOpacity
            dblOpacity = dblOpacity - 0.005
        Loop
        Me.Close()
    End Sub
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strVersion As String
        Dim key As Microsoft.Win32.RegistryKey

        LoadApplicationIcon(Me)
        ' The version is read only when the subkey exists, and the key is closed right after
        ' reading.
        key = LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser")
        If key IsNot Nothing Then
            strVersion = key.GetValue("Version")
            key.Close()
        End If
        lblAbout.Text = vbCrLf & "ZenneRix " & strVersion & vbCrLf & vbCrLf & " ©2007. Fabrikam Software. All rights reserved." & vbCrLf & vbCrLf & "Warning: This computer program is protected by copyright laws and international" & vbCrLf & "treaties. Unauthorized reproduction or distribution of this program, or any portion" & vbCrLf & "of it, is strictly prohibited." & vbCrLf & vbCrLf & "MELRANEX and the MELRANEX logo are trademarks of Fabrikam Software, " & vbCrLf & "LLC and may be registered in certain jurisdictions. All other names and marks are" & vbCrLf & "property of their respective owners."
        ' When the registration flag is True, the key and licensee labels show the stored strings;
        ' otherwise both read Unregistered.
        If blnRegister = True Then
            lblKey.Text = strDecryptedKey
            lbllicenseTo.Text = strUserName
        Else
            lblKey.Text = "Unregistered"
            lbllicenseTo.Text = "Unregistered"
        End If
        ' A hidden form is made fully transparent before it is shown, so the fade-in starts from
        ' nothing.
        If Me.Visible = False Then
            Me.Opacity = 0
            Me.Visible = True
        End If

        ' Clamping keeps the fade-in target at most 1, the top of the Opacity range.
        If Max_Opacity > 1 Then
            Max_Opacity = 1
        End If

        ' dblOpacity is a Double stepping by the default 1, so this runs only for 0 and 1; the fade-in
        ' is two steps with a 400001-pass wait between.
        For dblOpacity = 0 To Max_Opacity
            For i = 0 To 400000
            Next
            Me.Opacity = dblOpacity
            Me.Refresh()
        Next dblOpacity

    End Sub
    ''' <summary>
    ''' Same fade-out as clicking the about label: about 200 steps down from 1, then close.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        dblOpacity = 1
        Do Until dblOpacity < 0
            Me.Opacity = dblOpacity
            dblOpacity = dblOpacity - 0.005
        Loop
        Me.Close()
    End Sub

#End Region

End Class
