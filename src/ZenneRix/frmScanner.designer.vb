Partial Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents gvprofile As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cmbQuality As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbPaperSize As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbFileFormat As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents BarbtnStatusbar As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barbtnpagecount As DevExpress.XtraBars.BarStaticItem

    Friend WithEvents ImglstScan1 As DevExpress.Utils.ImageCollection
    Friend WithEvents Imglstscan2 As DevExpress.Utils.ImageCollection
    Friend WithEvents txtdesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmbtemp As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lbldesc As System.Windows.Forms.Label
End Class
