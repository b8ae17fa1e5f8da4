Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents imgCmbdrfl As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents ImagesSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImagesLarge As System.Windows.Forms.ImageList
    Friend WithEvents cmbFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDet As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnList As DevExpress.XtraEditors.SimpleButton
End Class
