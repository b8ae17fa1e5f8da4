' Confirms a deletion and carries it out. The caller picks a mode through the constructor, and Yes
' runs the matching delete before closing with an OK result. Modes "D" and "F" act on the node
' focused in the main form's explorer tree. "Grid" passes the stored row IDs and grid view to a
' grid delete routine. No closes the form without setting a result.
Imports DevExpress.XtraEditors.XtraForm
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports System.Drawing.Drawing2D

Public Class frmTemp

    Private intSelectedRowID As Integer()
    Private gdActiveView As GridView
    Private DeleteMode As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The row IDs and grid view are read only in "Grid" mode, so the other modes can leave them
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal DeleteMode As String, Optional ByVal intSelectedRowID As Integer() = Nothing, Optional ByVal gdActiveView As DevExpress.XtraGrid.Views.Grid.GridView = Nothing)
        MyBase.New()

        Me.intSelectedRowID = intSelectedRowID
        Me.gdActiveView = gdActiveView
        Me.DeleteMode = DeleteMode

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        ' Any exception skips the OK result; the error is shown and the dialog closes.
        Try
            Select Case DeleteMode
                Case "D"
                    Application.DoEvents()
                    ' The first 10 characters of the focused node's second column go to both the
                    ' constructor and the delete call. A shorter value makes Substring throw, and
                    ' the outer Catch handles it.
                    Dim cDelete As New clsDeleteFileFolders(objMain.trvExplorer.FocusedNode.Item(1).substring(0, 10))
                    Call cDelete.DeleteDrawer(objMain.trvExplorer.FocusedNode.Item(1).Substring(0, 10))
                    cDelete.Connection(False)
                    cDelete = Nothing
                Case "F"
                    Dim objWaitDialog As WaitDialogForm
                    objWaitDialog = New WaitDialogForm("", "Deleting files/folders..." + ControlChars.NewLine + "Please wait...", New Size(250, 75), Me)
                    Dim cDelete As clsDeleteFileFolders = Nothing
                    Try
                        objWaitDialog.Owner = objMain
                        ' Hiding this dialog leaves only the wait dialog on screen during the
                        ' delete.
                        Me.Visible = False
                        Application.DoEvents()
                        cDelete = New clsDeleteFileFolders(objMain.trvExplorer.FocusedNode(1).ToString)
                        ' The fourth argument is the 10 characters just before the last backslash.
                        ' For "0123456789\ABCDEFGHIJ\f" the last backslash is at index 21, so the
                        ' substring starts at 11 and yields "ABCDEFGHIJ".
                        cDelete.DeleteFileFolder(objMain.trvExplorer.FocusedNode.Tag, objMain.trvExplorer.FocusedNode(0).ToString, 1, objMain.trvExplorer.FocusedNode.Item(1).substring(objMain.trvExplorer.FocusedNode.Item(1).lastindexof("\") - 10).substring(0, 10), objMain.trvExplorer.FocusedNode.Item(1).Substring(0, 10), "0")
                        objMain.Activate()
                    Finally
                        ' This runs even when the delete throws, so the wait dialog and connection
                        ' close before the outer Catch shows the error.
                        objWaitDialog.Close()
                        If cDelete IsNot Nothing Then cDelete.Connection(False)
                        cDelete = Nothing
                    End Try
                Case "Grid"
                    Call Grid_DeleteFileFolder(Me.intSelectedRowID, gdActiveView)
            End Select
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
            Me.Close()
        End Try
    End Sub

    Private Sub frmTemp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = strDPETitle & " - Confirm Delete"
        PictureEdit1.Image = System.Drawing.SystemIcons.Question.ToBitmap
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.Close()
    End Sub

End Class
