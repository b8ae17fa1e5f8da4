Partial Class frmPreviewPdf
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents BarPreview As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents btnZoomOut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnZoomIn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnRotate As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnActualSize As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnFitPage As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnFitWidth As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnFirstPg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnPrevPg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bstNoofPage As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btnNextPg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnLastPg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnPrevPic As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnNextPic As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pbxPreview As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents PrintingSystem1 As DevExpress.XtraPrinting.PrintingSystem
    Friend WithEvents tbtnPicture As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btnAntiRotate As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnPrint As DevExpress.XtraBars.BarButtonItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreviewPdf))
        Me.BarPreview = New DevExpress.XtraBars.BarManager
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.btnZoomOut = New DevExpress.XtraBars.BarButtonItem
        Me.btnZoomIn = New DevExpress.XtraBars.BarButtonItem
        Me.btnRotate = New DevExpress.XtraBars.BarButtonItem
        Me.btnAntiRotate = New DevExpress.XtraBars.BarButtonItem
        Me.btnActualSize = New DevExpress.XtraBars.BarButtonItem
        Me.btnFitPage = New DevExpress.XtraBars.BarButtonItem
        Me.btnFitWidth = New DevExpress.XtraBars.BarButtonItem
        Me.btnFirstPg = New DevExpress.XtraBars.BarButtonItem
        Me.btnPrevPg = New DevExpress.XtraBars.BarButtonItem
        Me.bstNoofPage = New DevExpress.XtraBars.BarStaticItem
        Me.btnNextPg = New DevExpress.XtraBars.BarButtonItem
        Me.btnLastPg = New DevExpress.XtraBars.BarButtonItem
        Me.btnPrint = New DevExpress.XtraBars.BarButtonItem
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.btnPrevPic = New DevExpress.XtraBars.BarButtonItem
        Me.tbtnPicture = New DevExpress.XtraBars.BarStaticItem
        Me.btnNextPic = New DevExpress.XtraBars.BarButtonItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pbxPreview = New DevExpress.XtraEditors.PictureEdit
        Me.PrintingSystem1 = New DevExpress.XtraPrinting.PrintingSystem(Me.components)
        CType(Me.BarPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.pbxPreview.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintingSystem1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarPreview
        '
        Me.BarPreview.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar2})
        Me.BarPreview.DockControls.Add(Me.barDockControlTop)
        Me.BarPreview.DockControls.Add(Me.barDockControlBottom)
        Me.BarPreview.DockControls.Add(Me.barDockControlLeft)
        Me.BarPreview.DockControls.Add(Me.barDockControlRight)
        Me.BarPreview.Form = Me
        Me.BarPreview.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnZoomOut, Me.btnZoomIn, Me.btnRotate, Me.btnAntiRotate, Me.btnActualSize, Me.btnFitPage, Me.btnFitWidth, Me.btnFirstPg, Me.btnPrevPg, Me.bstNoofPage, Me.btnNextPg, Me.btnLastPg, Me.btnPrevPic, Me.tbtnPicture, Me.btnNextPic, Me.btnPrint})
        Me.BarPreview.MainMenu = Me.Bar1
        Me.BarPreview.MaxItemId = 20
        '
        'Bar1
        '
        Me.Bar1.Appearance.Options.UseBackColor = True
        Me.Bar1.BarName = "Custom 1"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnZoomOut), New DevExpress.XtraBars.LinkPersistInfo(Me.btnZoomIn), New DevExpress.XtraBars.LinkPersistInfo(Me.btnRotate, True), New DevExpress.XtraBars.LinkPersistInfo(Me.btnAntiRotate), New DevExpress.XtraBars.LinkPersistInfo(Me.btnActualSize, True), New DevExpress.XtraBars.LinkPersistInfo(Me.btnFitPage), New DevExpress.XtraBars.LinkPersistInfo(Me.btnFitWidth), New DevExpress.XtraBars.LinkPersistInfo(Me.btnFirstPg, True), New DevExpress.XtraBars.LinkPersistInfo(Me.btnPrevPg), New DevExpress.XtraBars.LinkPersistInfo(Me.bstNoofPage), New DevExpress.XtraBars.LinkPersistInfo(Me.btnNextPg), New DevExpress.XtraBars.LinkPersistInfo(Me.btnLastPg), New DevExpress.XtraBars.LinkPersistInfo(Me.btnPrint)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DisableCustomization = True
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.RotateWhenVertical = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Custom 1"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Caption = "ZO"
        Me.btnZoomOut.Glyph = CType(resources.GetObject("btnZoomOut.Glyph"), System.Drawing.Image)
        Me.btnZoomOut.Hint = "Zoom Out"
        Me.btnZoomOut.Id = 1
        Me.btnZoomOut.Name = "btnZoomOut"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Caption = "ZI"
        Me.btnZoomIn.Glyph = CType(resources.GetObject("btnZoomIn.Glyph"), System.Drawing.Image)
        Me.btnZoomIn.Hint = "Zoom In"
        Me.btnZoomIn.Id = 2
        Me.btnZoomIn.Name = "btnZoomIn"
        '
        'btnRotate
        '
        Me.btnRotate.Caption = "Rl"
        Me.btnRotate.Glyph = CType(resources.GetObject("btnRotate.Glyph"), System.Drawing.Image)
        Me.btnRotate.Hint = "Rotate Clockwise"
        Me.btnRotate.Id = 3
        Me.btnRotate.Name = "btnRotate"
        '
        'btnAntiRotate
        '
        Me.btnAntiRotate.Caption = "RR"
        Me.btnAntiRotate.Description = "Rotate Anti-clockwise"
        Me.btnAntiRotate.Glyph = CType(resources.GetObject("btnAntiRotate.Glyph"), System.Drawing.Image)
        Me.btnAntiRotate.Hint = "Rotate Anti-clockwise"
        Me.btnAntiRotate.Id = 4
        Me.btnAntiRotate.Name = "btnAntiRotate"
        '
        'btnActualSize
        '
        Me.btnActualSize.Glyph = CType(resources.GetObject("btnActualSize.Glyph"), System.Drawing.Image)
        Me.btnActualSize.Hint = "Actual Size"
        Me.btnActualSize.Id = 5
        Me.btnActualSize.Name = "btnActualSize"
        '
        'btnFitPage
        '
        Me.btnFitPage.Caption = "F"
        Me.btnFitPage.Glyph = CType(resources.GetObject("btnFitPage.Glyph"), System.Drawing.Image)
        Me.btnFitPage.Hint = "Fit Window"
        Me.btnFitPage.Id = 6
        Me.btnFitPage.Name = "btnFitPage"
        '
        'btnFitWidth
        '
        Me.btnFitWidth.Caption = "F"
        Me.btnFitWidth.Glyph = CType(resources.GetObject("btnFitWidth.Glyph"), System.Drawing.Image)
        Me.btnFitWidth.Hint = "Fit Width"
        Me.btnFitWidth.Id = 7
        Me.btnFitWidth.Name = "btnFitWidth"
        '
        'btnFirstPg
        '
        Me.btnFirstPg.Caption = "Pr"
        Me.btnFirstPg.Glyph = CType(resources.GetObject("btnFirstPg.Glyph"), System.Drawing.Image)
        Me.btnFirstPg.Hint = "First Page"
        Me.btnFirstPg.Id = 8
        Me.btnFirstPg.Name = "btnFirstPg"
        '
        'btnPrevPg
        '
        Me.btnPrevPg.Caption = "L"
        Me.btnPrevPg.Glyph = CType(resources.GetObject("btnPrevPg.Glyph"), System.Drawing.Image)
        Me.btnPrevPg.Hint = "Previous Page"
        Me.btnPrevPg.Id = 9
        Me.btnPrevPg.Name = "btnPrevPg"
        '
        'bstNoofPage
        '
        Me.bstNoofPage.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bstNoofPage.Caption = "Page:            "
        Me.bstNoofPage.Hint = "Number of Pages"
        Me.bstNoofPage.Id = 10
        Me.bstNoofPage.Name = "bstNoofPage"
        Me.bstNoofPage.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'btnNextPg
        '
        Me.btnNextPg.Caption = "N"
        Me.btnNextPg.Glyph = CType(resources.GetObject("btnNextPg.Glyph"), System.Drawing.Image)
        Me.btnNextPg.Hint = "Next Page"
        Me.btnNextPg.Id = 11
        Me.btnNextPg.Name = "btnNextPg"
        '
        'btnLastPg
        '
        Me.btnLastPg.Caption = "L"
        Me.btnLastPg.Glyph = CType(resources.GetObject("btnLastPg.Glyph"), System.Drawing.Image)
        Me.btnLastPg.Hint = "Last Page"
        Me.btnLastPg.Id = 12
        Me.btnLastPg.Name = "btnLastPg"
        '
        'btnPrint
        '
        Me.btnPrint.Glyph = CType(resources.GetObject("btnPrint.Glyph"), System.Drawing.Image)
        Me.btnPrint.Id = 19
        Me.btnPrint.Name = "btnPrint"
        '
        'Bar2
        '
        Me.Bar2.BarName = "Custom 3"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar2.FloatLocation = New System.Drawing.Point(41, 553)
        Me.Bar2.FloatSize = New System.Drawing.Size(400, 23)
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnPrevPic), New DevExpress.XtraBars.LinkPersistInfo(Me.tbtnPicture), New DevExpress.XtraBars.LinkPersistInfo(Me.btnNextPic)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.RotateWhenVertical = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Status Bar"
        '
        'btnPrevPic
        '
        Me.btnPrevPic.Caption = "NP"
        Me.btnPrevPic.Glyph = CType(resources.GetObject("btnPrevPic.Glyph"), System.Drawing.Image)
        Me.btnPrevPic.Id = 13
        Me.btnPrevPic.Name = "btnPrevPic"
        '
        'tbtnPicture
        '
        Me.tbtnPicture.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.tbtnPicture.Caption = "File:    "
        Me.tbtnPicture.Id = 14
        Me.tbtnPicture.Name = "tbtnPicture"
        Me.tbtnPicture.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'btnNextPic
        '
        Me.btnNextPic.Caption = "PP"
        Me.btnNextPic.Glyph = CType(resources.GetObject("btnNextPic.Glyph"), System.Drawing.Image)
        Me.btnNextPic.Id = 15
        Me.btnNextPic.Name = "btnNextPic"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.pbxPreview)
        Me.Panel1.Location = New System.Drawing.Point(6, 34)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(378, 462)
        Me.Panel1.TabIndex = 4
        '
        'pbxPreview
        '
        Me.pbxPreview.Location = New System.Drawing.Point(1, 0)
        Me.pbxPreview.Name = "pbxPreview"
        Me.pbxPreview.Properties.Appearance.BackColor = System.Drawing.Color.Gray
        Me.pbxPreview.Properties.Appearance.Options.UseBackColor = True
        Me.pbxPreview.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxPreview.Properties.ShowMenu = False
        Me.pbxPreview.Size = New System.Drawing.Size(374, 458)
        Me.pbxPreview.TabIndex = 0
        '
        'frmPreviewPdf
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(392, 526)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "frmPreviewPdf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.BarPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.pbxPreview.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintingSystem1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
