Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents lblMedia As System.Windows.Forms.Label
    Friend WithEvents txtBackupLocation As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PicStatusImage As System.Windows.Forms.PictureBox
    Friend WithEvents picmainstat As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCDDVDRestore As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlLocalRestore As DevExpress.XtraEditors.PanelControl
    Friend WithEvents rbtnRestoreType As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cmbBackupDevice As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbRestoreDevice As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblDrive As System.Windows.Forms.Label
    Friend WithEvents lblBackup As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbtnDiskType As DevExpress.XtraEditors.RadioGroup

End Class
