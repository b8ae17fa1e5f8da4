Imports DevExpress.XtraBars
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents look_feel As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents imlTaskActions As System.Windows.Forms.ImageList
    Friend WithEvents imlTaskAttributes As System.Windows.Forms.ImageList
    Friend WithEvents btnCabinet As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarMdiChildrenListDel As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents BarMdiChildrenListEdit As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents miPopupRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_btnShowaudit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_btnShowVersion As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_btnCut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_btnCopy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_btnPaste As DevExpress.XtraBars.BarButtonItem

    Friend WithEvents gbxSearch As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnstopSearch As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblSaveSearch As System.Windows.Forms.Label
    Friend WithEvents tbxSaveSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnSaveSearch As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents mi_popsendto As DevExpress.XtraBars.BarSubItem
    Friend WithEvents mi_popFolderDlg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_popEmailDlg As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_NewCabinet As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_NewCabFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_Scan As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_SendTo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarbtnSendto As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents miPopup_SentTo As DevExpress.XtraBars.BarSubItem
    Friend WithEvents miPopup_Email As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_SentToFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popupTask As DevExpress.XtraBars.PopupMenu
    Friend WithEvents miNewTask As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miEditTask As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miDeleteTask As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPriority As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miMarkDone As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miFileTask As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miPopup_Cut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Cut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Copy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Paste As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Rename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_BurnCD As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarBtnSep As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_NewTab As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Open As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Cut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Copy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Paste As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Rename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Search As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Property As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_SelectAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopupGV_Refresh As DevExpress.XtraBars.BarButtonItem
End Class
