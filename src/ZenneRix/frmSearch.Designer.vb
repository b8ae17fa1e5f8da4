Partial Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents cbkContent As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbkDescription As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbkFileName As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
