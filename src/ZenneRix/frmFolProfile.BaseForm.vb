Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm

End Class
