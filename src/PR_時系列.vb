' Creates two hidden controls, a rich text box and a plain text box, that share one month column's
' position and width. Print later fills and shows one of them at the given row offset and height.
Imports GrapeCity.ActiveReports.SectionReportModel
Imports PRJ_NenkanSido.ReportUnility
Public Class PR_時系列
    Public Property Rtx As RichTextBox
    Public Property Tbx As TextBox

    Public Sub New(ByVal l As ControlCollection, ByVal intMonth As Integer)
        With N_MONTH(intMonth)
            Rtx = New RichTextBox
            Rtx.Left = .PrintX
            Rtx.Top = 0
            Rtx.Width = .PrintW
            Rtx.Height = 0
            Rtx.Font = P_道徳時系列フォント
            Rtx.CanGrow = False
            Rtx.Visible = False
            l.Add(Rtx)

            Tbx = CreateTextBox(l, P_道徳時系列フォント, .PrintX, 0F, .PrintW, 0F)
            Tbx.Padding = 時系列余白
            Tbx.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Left
            Tbx.VerticalAlignment = GrapeCity.ActiveReports.Document.Section.VerticalTextAlignment.Top
            Tbx.Visible = False
            l.Add(Tbx)
        End With
    End Sub

    Public Sub Print(ByVal KMK As WK_KAMOKU, ByVal intMonth As Integer, ByVal sngY As Single)
        ' A zero sequence number prints the month's schedule in the rich box with holiday spans in
        ' red. Any other value prints the unit text in the plain box.
        If KMK.SeqNo = 0 Then
            With KMK.YOTEI(intMonth)
                Dim ary As List(Of Integer()) = .GetHolidayPosition(True)
                Rtx.Text = .Yotei
                Rtx.Top = sngY
                Rtx.Height = KMK.PrintH
                Rtx.Font = KMK.PrintFont(intMonth)
                Rtx.Visible = True
                ' The whole text gets the month's font before coloring, so each span keeps that
                ' font.
                Rtx.SelectionStart = 0
                Rtx.SelectionLength = Rtx.Text.Length
                Rtx.SelectionFont = KMK.PrintFont(intMonth)
                For i As Integer = 0 To ary.Count - 1
                    ' Each entry is a start offset and a length. For example, {3, 2} colors
                    ' characters 3 and 4.
                    Rtx.SelectionStart = ary(i)(0)
                    Rtx.SelectionLength = ary(i)(1)
                    Rtx.SelectionColor = Color.Red
                Next
            End With
        Else
            Tbx.Text = KMK.TangenDotokuText(intMonth)
            Tbx.Top = sngY
            Tbx.Height = KMK.PrintH
            Tbx.Font = KMK.PrintFont(intMonth)
            Tbx.Visible = True
        End If
    End Sub
End Class
