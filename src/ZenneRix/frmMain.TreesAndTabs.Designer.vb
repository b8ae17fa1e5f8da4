Partial Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents chkMoneyTwins As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkLilian As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkiMaginary As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents chkLondonLiqSky As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents trvExplorer As DevExpress.XtraTreeList.TreeList
    Friend WithEvents tabcMain As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents trvTask As DevExpress.XtraTreeList.TreeList

End Class
