''' <summary>
''' The Safe Info report (Print_SafeInfo, Export_SafeInfo): the category name and the date at the
''' top, one group per stored record (CATITEMID), its item names and values as the detail rows, and
''' the program's name at the foot. The callers bind the labels and set the group field.
''' </summary>
Public Class rptSafeInfo1
    Inherits DevExpress.XtraReports.UI.XtraReport
    Friend PageHeader As New DevExpress.XtraReports.UI.PageHeaderBand
    Friend GroupHeader1 As New DevExpress.XtraReports.UI.GroupHeaderBand
    Friend Detail As New DevExpress.XtraReports.UI.DetailBand
    Friend PageFooter As New DevExpress.XtraReports.UI.PageFooterBand
    Friend lblCatname As New DevExpress.XtraReports.UI.XRLabel, lblDate As New DevExpress.XtraReports.UI.XRLabel
    Friend lblCatitemid As New DevExpress.XtraReports.UI.XRLabel
    Friend lblItemname As New DevExpress.XtraReports.UI.XRLabel, lblItemValue As New DevExpress.XtraReports.UI.XRLabel
    Friend lblDocsFooter As New DevExpress.XtraReports.UI.XRLabel

    Public Sub New()
        lblCatname.SizeF = New SizeF(450, 30)
        lblCatname.Font = New Font("Tahoma", 14, FontStyle.Bold)
        lblDate.LocationF = New PointF(450, 0)
        lblDate.SizeF = New SizeF(200, 30)
        PageHeader.HeightF = 45
        PageHeader.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {lblCatname, lblDate})
        ' The record id only separates the groups; it is not printed.
        lblCatitemid.Visible = False
        GroupHeader1.HeightF = 15
        GroupHeader1.Controls.Add(lblCatitemid)
        lblItemname.SizeF = New SizeF(200, 23)
        lblItemname.Font = New Font("Tahoma", 9.75, FontStyle.Bold)
        lblItemValue.LocationF = New PointF(200, 0)
        lblItemValue.SizeF = New SizeF(450, 23)
        Detail.HeightF = 25
        Detail.Controls.AddRange(New DevExpress.XtraReports.UI.XRControl() {lblItemname, lblItemValue})
        lblDocsFooter.SizeF = New SizeF(650, 23)
        PageFooter.HeightF = 30
        PageFooter.Controls.Add(lblDocsFooter)
        Bands.AddRange(New DevExpress.XtraReports.UI.Band() {PageHeader, GroupHeader1, Detail, PageFooter})
    End Sub
End Class
