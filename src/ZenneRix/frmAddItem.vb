' Dialog for adding or editing a named property, exchanging its values through the public
' PropValue hashtable under the keys Name, Type, Hidden and Default. The open mode passed to the
' constructor picks the caption on load. In edit mode the controls are filled from PropValue, so
' the caller must populate it before the form loads. Saving rejects a blank name, then rebuilds
' PropValue from the controls and sets an OK result for the caller to read back.
Partial Public Class frmAddItem
    Dim OpenMode As String, ItemID As Integer, CatID As Integer
    Public PropValue As New Hashtable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal OpenMode As String, Optional ByVal ItemID As Short = 0, Optional ByVal CatID As Short = 0)
        MyBase.New()
        Me.OpenMode = OpenMode
        Me.ItemID = ItemID
        Me.CatID = CatID
        InitializeComponent()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If txtItemName.Text.Trim = "" Then
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtItemName.Focus()
            Exit Sub
        Else
            ' Clearing first matters because Hashtable.Add throws on a key that already exists, as
            ' it would when the table arrived filled for editing.
            PropValue.Clear()
            PropValue.Add("Name", txtItemName.Text.Trim)
            If rdbtnType.SelectedIndex = 0 Then
                PropValue.Add("Type", "Text")
            Else
                PropValue.Add("Type", "Memo")
            End If
            ' Flags are stored as "Y"/"N" strings, the same values the load handler compares
            ' against.
            PropValue.Add("Hidden", IIf(chkHidden.Checked, "Y", "N"))
            PropValue.Add("Default", IIf(chkDefault.Checked, "Y", "N"))

            Me.Close()
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub frmAddItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadApplicationIcon(Me)

        If OpenMode = "N" Then
            Me.Text = strDPETitle & " - Add Property"
        ElseIf OpenMode = "E" Then
            Me.Text = strDPETitle & " - Edit Property"
            txtItemName.Text = PropValue.Item("Name")
            ' A Type other than Text or Memo leaves the radio group at its designed selection.
            If PropValue.Item("Type") = "Text" Then
                rdbtnType.SelectedIndex = 0
            ElseIf PropValue.Item("Type") = "Memo" Then
                rdbtnType.SelectedIndex = 1
            End If

            If PropValue.Item("Hidden") = "Y" Then
                chkHidden.Checked = True
            Else
                chkHidden.Checked = False
            End If
            If PropValue.Item("Default") = "Y" Then
                chkDefault.Checked = True
            Else
                chkDefault.Checked = False
            End If
            txtItemName.Focus()
            ' Selects the whole name so typing replaces it.
            SendKeys.Send("{HOME}+{END}")
        End If
    End Sub
End Class
