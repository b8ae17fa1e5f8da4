Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm
    Dim strCheckoutPath As String
    Private lbl6 As System.Windows.Forms.Label
#Region " Windows Forms Designer generated code "

    Friend WithEvents ChkSysStart As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents ChkAddins As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkEnhancedview As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkOpen As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkProfPnl As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkPrevPnl As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cmbSkin As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkPdfOpen As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents txtCheckOutLoc As DevExpress.XtraEditors.ButtonEdit

    Private Sub setgencontrol()
        Try
            ChkSysStart = New DevExpress.XtraEditors.CheckEdit
            With ChkSysStart
                .Location = New System.Drawing.Point(16, 8)
                .Properties.AutoHeight = False
                .Properties.Caption = "Start Melranex on start up"
                .Size = New System.Drawing.Size(160, 22)
            End With
            Me.pnlPref.Controls.Add(ChkSysStart)

            ChkAddins = New DevExpress.XtraEditors.CheckEdit
            ChkAddins.Properties.Appearance.Options.UseTextOptions = True
            ChkAddins.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            ChkAddins.Properties.AutoHeight = False
            ChkAddins.Properties.Caption = "Integrate Melranex into MS Office to save files directly from Word, Excel, PowerPoint and Outlook" & _
                " into Melranex"
            ChkAddins.Location = New System.Drawing.Point(16, ChkSysStart.Location.Y + 23)
            ChkAddins.Size = New System.Drawing.Size(385, 40)
            Me.pnlPref.Controls.Add(ChkAddins)


            chkEnhancedview = New DevExpress.XtraEditors.CheckEdit
            chkEnhancedview.Properties.Appearance.Options.UseTextOptions = True
            chkEnhancedview.Properties.AutoHeight = False
            chkEnhancedview.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            chkEnhancedview.Properties.Caption = "Use alternate color coding in the file lists for easier distinction between consecutive " & _
            "files"
            chkEnhancedview.Location = New System.Drawing.Point(16, ChkAddins.Location.Y + 32)
            chkEnhancedview.Size = New System.Drawing.Size(385, 40)
            Me.pnlPref.Controls.Add(chkEnhancedview)

            chkOpen = New DevExpress.XtraEditors.CheckEdit
            chkOpen.Location = New System.Drawing.Point(16, chkEnhancedview.Location.Y + 42)
            chkOpen.Name = "chkOpen"
            chkOpen.Properties.Caption = "Checkout files for editing on double click"
            chkOpen.Size = New System.Drawing.Size(384, 19)
            chkOpen.Visible = True
            Me.pnlPref.Controls.Add(chkOpen)

            chkProfPnl = New DevExpress.XtraEditors.CheckEdit
            chkProfPnl.Location = New System.Drawing.Point(16, chkOpen.Location.Y + 23)
            chkProfPnl.Name = "chkProfPnl"
            chkProfPnl.Properties.Caption = "Show Profile Panel in the main window"
            chkProfPnl.Size = New System.Drawing.Size(384, 19)
            chkProfPnl.Visible = True
            Me.pnlPref.Controls.Add(chkProfPnl)

            chkPrevPnl = New DevExpress.XtraEditors.CheckEdit
            chkPrevPnl.Location = New System.Drawing.Point(40, chkProfPnl.Location.Y + 25)
            chkPrevPnl.Name = "chkPrevPnl"
            chkPrevPnl.Properties.Caption = "Show Image Preivew panel"
            chkPrevPnl.Size = New System.Drawing.Size(384, 19)
            chkPrevPnl.Visible = True
            Me.pnlPref.Controls.Add(chkPrevPnl)

            chkPdfOpen = New DevExpress.XtraEditors.CheckEdit()
            chkPdfOpen.Location = New System.Drawing.Point(16, 180)
            chkPdfOpen.Name = "chkPdfOpen"
            chkPdfOpen.Properties.Appearance.Options.UseTextOptions = True
            chkPdfOpen.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            chkPdfOpen.Properties.AutoHeight = False
            chkPdfOpen.Properties.Caption = "On double click, open image and scanned PDF files in Melranex Preview window"
            chkPdfOpen.Size = New System.Drawing.Size(372, 35)
            chkPdfOpen.TabIndex = 18
            chkPdfOpen.Visible = True
            Me.pnlPref.Controls.Add(chkPdfOpen)

            'Label 4 and combobox cmbSkin
            Dim lbl4 As New System.Windows.Forms.Label
            lbl4.Text = "Current skin style:"
            lbl4.Location = New System.Drawing.Point(16, chkPdfOpen.Location.Y + 40)
            lbl4.Size = New System.Drawing.Size(100, 24)
            lbl4.SendToBack()
            lbl4.Visible = True
            Me.pnlPref.Controls.Add(lbl4)

            cmbSkin = New DevExpress.XtraEditors.ComboBoxEdit
            cmbSkin.Location = New System.Drawing.Point(120, chkPdfOpen.Location.Y + 40)
            cmbSkin.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            cmbSkin.Size = New System.Drawing.Size(150, 24)
            cmbSkin.Visible = True
            cmbSkin.BringToFront()
            Me.pnlPref.Controls.Add(cmbSkin)

            Dim grCheckOutView As New DevExpress.XtraEditors.GroupControl
            grCheckOutView.Location = New System.Drawing.Point(16, cmbSkin.Location.Y + 30)
            grCheckOutView.Size = New System.Drawing.Size(385, 60)
            grCheckOutView.Text = "Checkout Location"
            Me.pnlPref.Controls.Add(grCheckOutView)

            Dim lblCheckoutPath As New System.Windows.Forms.Label
            lblCheckoutPath.Text = "Checkout Location:"
            lblCheckoutPath.Location = New System.Drawing.Point(5, 32)
            lblCheckoutPath.Size = New System.Drawing.Size(100, 24)
            lblCheckoutPath.Visible = True
            grCheckOutView.Controls.Add(lblCheckoutPath)

            txtCheckOutLoc = New DevExpress.XtraEditors.ButtonEdit
            txtCheckOutLoc.Text = getXml("CheckoutPath")
            strCheckoutPath = txtCheckOutLoc.Text.Trim
            txtCheckOutLoc.Location = New System.Drawing.Point(110, 30)
            txtCheckOutLoc.Size = New System.Drawing.Size(270, 24)
            txtCheckOutLoc.Properties.ReadOnly = True
            txtCheckOutLoc.Visible = True
            grCheckOutView.Controls.Add(txtCheckOutLoc)

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    Friend WithEvents grpBck As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnBackup As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbOptInterval As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnExportEntireRepository As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grprep As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnOptNow As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ChkOpt As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnBrowseRepository As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpChangeRepository As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtRepositoryLocation As DevExpress.XtraEditors.TextEdit
    Friend WithEvents rdCdDvd As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents grpExport As DevExpress.XtraEditors.GroupControl

    Private Sub setrepcontrol()
        Try
            grpBck = New DevExpress.XtraEditors.GroupControl
            grpBck.Size = New System.Drawing.Size(392, 65)
            grpBck.Location = New System.Drawing.Point(8, 8)
            grpBck.Text = "Backup/Restore"
            Me.pnlPref.Controls.Add(grpBck)

            Dim lbl5 As New System.Windows.Forms.Label
            lbl5.Text = "Use this option to backup or restore entire repository to a Local/Network location" & _
            " or directly to a CD/DVD media."
            lbl5.Size = New System.Drawing.Size(286, 64)
            lbl5.Location = New System.Drawing.Point(8, 24)
            grpBck.Controls.Add(lbl5)

            btnBackup = New DevExpress.XtraEditors.SimpleButton
            btnBackup.Text = "&Backup/Restore"
            btnBackup.Size = New System.Drawing.Size(90, 25)
            btnBackup.Location = New System.Drawing.Point(298, 26)
            grpBck.Controls.Add(btnBackup)

            grprep = New DevExpress.XtraEditors.GroupControl
            grprep.Size = New System.Drawing.Size(392, 85)
            grprep.Location = New System.Drawing.Point(8, 80)
            grprep.Text = "Optimization"
            Me.pnlPref.Controls.Add(grprep)

            Dim lbl8 As New System.Windows.Forms.Label
            lbl8.Text = "Optimizing the documents repository helps keep the application running smoothly and" & _
            " frees up unused space."
            lbl8.Size = New System.Drawing.Size(293, 32)
            lbl8.Location = New System.Drawing.Point(8, 22)

            grprep.Controls.Add(lbl8)

            ChkOpt = New DevExpress.XtraEditors.CheckEdit
            ChkOpt.Location = New System.Drawing.Point(6, 54)
            ChkOpt.Properties.AutoHeight = False
            ChkOpt.Properties.Caption = "Automatically optimize the documents repository every:"
            ChkOpt.Size = New System.Drawing.Size(285, 25)
            grprep.Controls.Add(ChkOpt)

            cmbOptInterval = New DevExpress.XtraEditors.ComboBoxEdit
            cmbOptInterval.Size = New System.Drawing.Size(75, 20)
            cmbOptInterval.Location = New System.Drawing.Point(300, 56)
            cmbOptInterval.Properties.Items.Add("1 month")
            cmbOptInterval.Properties.Items.Add("2 months")
            cmbOptInterval.Properties.Items.Add("4 months")
            cmbOptInterval.Properties.Items.Add("6 months")
            cmbOptInterval.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            grprep.Controls.Add(cmbOptInterval)


            btnOptNow = New DevExpress.XtraEditors.SimpleButton
            btnOptNow.Text = "&Start Now"
            btnOptNow.Location = New System.Drawing.Point(300, 25)
            btnOptNow.Size = New System.Drawing.Size(75, 25)
            grprep.Controls.Add(btnOptNow)

            grpChangeRepository = New DevExpress.XtraEditors.GroupControl
            grpChangeRepository.Size = New System.Drawing.Size(392, 65)
            grpChangeRepository.Location = New System.Drawing.Point(8, 170)
            grpChangeRepository.Text = "Repository Manager"
            Me.pnlPref.Controls.Add(grpChangeRepository)

            Dim lbl As New System.Windows.Forms.Label
            lbl.Text = "Current Repository:"
            lbl.Size = New System.Drawing.Size(102, 15)
            lbl.Location = New System.Drawing.Point(8, 20)
            grpChangeRepository.Controls.Add(lbl)

            lbl6 = New System.Windows.Forms.Label
            lbl6.Text = ""
            lbl6.Size = New System.Drawing.Size(50, 15)
            lbl6.AutoSize = True
            lbl6.Location = New System.Drawing.Point(110, 20)
            grpChangeRepository.Controls.Add(lbl6)

            Dim lblLoc As New System.Windows.Forms.Label
            lblLoc.Text = "Location:"
            lblLoc.Size = New System.Drawing.Size(50, 15)
            lblLoc.Location = New System.Drawing.Point(8, 40)
            grpChangeRepository.Controls.Add(lblLoc)

            btnBrowseRepository = New DevExpress.XtraEditors.SimpleButton
            btnBrowseRepository.Text = "&Manage Repositories"
            btnBrowseRepository.Location = New System.Drawing.Point(270, 37)
            btnBrowseRepository.Size = New System.Drawing.Size(115, 25)
            grpChangeRepository.Controls.Add(btnBrowseRepository)

            txtRepositoryLocation = New DevExpress.XtraEditors.TextEdit
            txtRepositoryLocation.Text = ""
            txtRepositoryLocation.Properties.ReadOnly = True
            txtRepositoryLocation.TabStop = False
            txtRepositoryLocation.Location = New System.Drawing.Point(60, 39)
            txtRepositoryLocation.Size = New System.Drawing.Size(200, 30)
            grpChangeRepository.Controls.Add(txtRepositoryLocation)

            grpExport = New DevExpress.XtraEditors.GroupControl
            grpExport.Size = New System.Drawing.Size(392, 72)
            grpExport.Location = New System.Drawing.Point(8, 240)
            grpExport.Text = "Archive"
            Me.pnlPref.Controls.Add(grpExport)

            Dim lbl1 As New System.Windows.Forms.Label
            lbl1.Text = "Export the entire documents repository in a hierarchical folder structure"
            lbl1.Location = New System.Drawing.Point(8, 22)
            lbl1.Size = New System.Drawing.Size(380, 15)
            grpExport.Controls.Add(lbl1)

            btnExportEntireRepository = New DevExpress.XtraEditors.SimpleButton
            btnExportEntireRepository.Text = "&Archive"
            btnExportEntireRepository.Location = New System.Drawing.Point(300, 41)
            btnExportEntireRepository.Size = New System.Drawing.Size(75, 25)
            grpExport.Controls.Add(btnExportEntireRepository)

            rdCdDvd = New DevExpress.XtraEditors.RadioGroup()
            rdCdDvd.Properties.Appearance.BackColor = Color.Transparent
            rdCdDvd.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "To CD/DVD Media"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "To other locations")})
            rdCdDvd.Location = New System.Drawing.Point(10, 40)
            rdCdDvd.Size = New System.Drawing.Size(250, 25)
            grpExport.Controls.Add(rdCdDvd)

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
End Class
