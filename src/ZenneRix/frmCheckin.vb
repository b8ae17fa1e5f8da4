' A check-in dialog that asks whether to record a new version and collects a version label,
' returning the choice through public fields. On load, the checkbox and version box follow the
' stored "CheckinNewVersion" setting, and toggling the checkbox keeps the box's enabled and
' read-only state in step. OK copies the choice into the fields and closes with DialogResult.OK,
' so callers should read them after that result.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils

Public Class frmCheckin
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Set True only by OK; nothing in this form resets it to False.
    ''' </summary>
    Public blnChekinDel As Boolean
    Public blnVersion As Boolean
    ''' <summary>
    ''' Trimmed version text, for example "  2.1 " becomes "2.1".
    ''' </summary>
    Public strVN As String
    Public blnCheckout As Boolean
    Public blnCancel As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub frmCheckin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDPETitle & " - Check In"
            SetOption()
        Catch excp As Exception
            If Show_Error Then
                MessageBox.Show(excp.ToString())
            End If
        End Try
    End Sub

    Private Sub SetOption()
        Try
            ' Only the exact value "Y" turns the option on; any other value leaves it off.
            If getXml("CheckinNewVersion") = "Y" Then
                chkNewVersion.Checked = True
                tbxVersion.Enabled = True
                tbxVersion.Properties.ReadOnly = False
            Else
                chkNewVersion.Checked = False
                tbxVersion.Enabled = False
                tbxVersion.Properties.ReadOnly = True
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            If chkNewVersion.Checked = True Then
                blnVersion = True
            Else
                blnVersion = False
            End If
            blnChekinDel = True
            strVN = tbxVersion.Text.Trim
            ' Setting DialogResult before Close lets a ShowDialog caller tell OK apart from
            ' Cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkNewVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNewVersion.CheckedChanged
        Try
            If chkNewVersion.Checked = True Then
                blnVersion = True
                tbxVersion.Enabled = True
                tbxVersion.Properties.ReadOnly = False
            Else
                blnVersion = False
                ' Clearing the text means a later OK stores an empty strVN.
                tbxVersion.Text = ""
                tbxVersion.Enabled = False
                tbxVersion.Properties.ReadOnly = True
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Cancel closes without touching blnVersion or strVN.
            blnCancel = True
            Me.Close()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
End Class
