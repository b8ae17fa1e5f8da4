Partial Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents cmdNextPg As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdPrevPg As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl4 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdOPenFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddpages As DevExpress.XtraBars.BarButtonItem
End Class
