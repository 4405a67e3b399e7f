' Creates a hidden, left- and top-aligned text box at the item's horizontal print position and
' width in the given control collection, to be placed and shown later.
Imports GrapeCity.ActiveReports.SectionReportModel
Imports PRJ_NenkanSido.ReportUnility
Public Class PR_内容項目別
    Public Property Tbx As TextBox

    Public Sub New(ByVal l As ControlCollection, ByVal DAT As WK_KAMOKU)
        Tbx = CreateTextBox(l, P_道徳内容項目別フォント, DAT.PrintX, 0F, DAT.PrintW, 0F)

        Tbx.Padding = 内容項目別余白
        Tbx.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Left
        Tbx.VerticalAlignment = GrapeCity.ActiveReports.Document.Section.VerticalTextAlignment.Top
        Tbx.Visible = False
        l.Add(Tbx)
    End Sub
End Class
