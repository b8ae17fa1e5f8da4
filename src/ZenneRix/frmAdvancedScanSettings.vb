''' <summary>
''' The scanner's advanced settings (frmScanner's Advanced link): brightness and contrast (colour
''' and grey modes), threshold (black and white), duplex, skipping blank pages below an ink
''' coverage in percent, and deskew. The caller reads the controls back when it returns OK.
''' </summary>
Public Class frmAdvancedScanSettings
    Inherits System.Windows.Forms.Form
    Friend spnBright As New NumericUpDown, spnContrast As New NumericUpDown, spnThreshold As New NumericUpDown, spnInkCoverage As New NumericUpDown
    Friend chkduplex As New CheckBox, chkdeskew As New CheckBox
    Friend WithEvents chkSkipBlnkPg As New CheckBox

    Public Sub New(ByVal blnAppend As Boolean, ByVal intBright As Integer, ByVal intContrast As Integer, ByVal intThreshold As Integer, ByVal blnDuplex As Boolean, ByVal blnSkipBlank As Boolean, ByVal blnDeskew As Boolean, ByVal dblInkCoverage As Double, ByVal intFileFormat As Integer)
        Me.Text = strDPETitle & " - Advanced Scan Settings"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 250)
        Dim strCaption() As String = {"Brightness:", "Contrast:", "Threshold:", "Ink coverage (%):"}
        Dim spn() As NumericUpDown = {spnBright, spnContrast, spnThreshold, spnInkCoverage}
        ' Rows sit 30 pixels apart, and each label is 2 pixels lower than its spinner so the text
        ' lines up; row 3 (ink coverage) has its spinner at y 100.
        For i As Integer = 0 To 3
            Dim lbl As New Label
            lbl.SetBounds(10, 12 + i * 30, 130, 20)
            lbl.Text = strCaption(i)
            spn(i).SetBounds(150, 10 + i * 30, 80, 20)
            ' Brightness and contrast (rows 0 and 1) take -50 to 50, threshold takes 0 to 40, and
            ' ink coverage takes 0 to 100.
            spn(i).Minimum = IIf(i < 2, -50, 0)
            spn(i).Maximum = IIf(i < 2, 50, IIf(i = 2, 40, 100))
            Me.Controls.AddRange(New Control() {lbl, spn(i)})
        Next
        ' The ranges are set before the values because a value outside a NumericUpDown's range
        ' makes the Value setter throw.
        spnBright.Value = intBright
        spnContrast.Value = intContrast
        spnThreshold.Value = intThreshold
        ' The caller passes a fraction, and the control shows a whole percent; for example, 0.07
        ' becomes 7.
        spnInkCoverage.Value = CDec(Math.Round(dblInkCoverage * 100))
        chkduplex.Text = "Duplex scan"
        chkduplex.Checked = blnDuplex
        chkSkipBlnkPg.Text = "Skip blank pages"
        chkSkipBlnkPg.Checked = blnSkipBlank
        ' Setting Checked to False raises no CheckedChanged event, so the enabled state is set
        ' directly here as well.
        spnInkCoverage.Enabled = blnSkipBlank
        chkdeskew.Text = "Correct crooked pages"
        chkdeskew.Checked = blnDeskew
        Dim btnOK As New Button, btnCancel As New Button
        btnOK.Text = "&OK"
        ' A button with a DialogResult closes a modal dialog with that result, and the caller acts
        ' only on OK.
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Text = "&Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        chkduplex.SetBounds(10, 130, 280, 20)
        chkSkipBlnkPg.SetBounds(10, 155, 280, 20)
        chkdeskew.SetBounds(10, 180, 280, 20)
        btnOK.SetBounds(134, 215, 75, 23)
        btnCancel.SetBounds(215, 215, 75, 23)
        Me.Controls.AddRange(New Control() {chkduplex, chkSkipBlnkPg, chkdeskew, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Ink coverage can be edited only while blank pages are being skipped.
    ''' </summary>
    Private Sub chkSkipBlnkPg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSkipBlnkPg.CheckedChanged
        spnInkCoverage.Enabled = chkSkipBlnkPg.Checked
    End Sub
End Class
