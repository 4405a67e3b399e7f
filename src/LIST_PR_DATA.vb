Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' 印刷データ１行：道徳内容項目(◆)・単元名・時数と、その行の色付け(分類)
''' </summary>
Public Class PR_DATA
    ''' <summary>
    ''' Bunrui is created across the full row width (◆ + name + hours) and serves only as a coloured
    ''' background band; Dotoku, TangenNm and Jisuu sit side by side over it.
    ''' </summary>
    Public Property Bunrui As TextBox
    Public Property Dotoku As TextBox
    Public Property TangenNm As TextBox
    Public Property Jisuu As TextBox
End Class

''' <summary>
''' 印刷の１列(月縦では科目、月横では月)：P_LineHeight 刻みの行
''' </summary>
Public Class LIST_PR_DATA
    Inherits List(Of PR_DATA)

    ''' <summary>
    ''' Left edge of this column in inches, used by Print to move TangenNm back when a row spans the
    ''' whole column or starts after the ◆ box.
    ''' </summary>
    Private _X As Single
    ''' <summary>
    ''' Whether the Bunrui band may show at all. ColorOf is still evaluated, but Print hides the
    ''' band when this is False.
    ''' </summary>
    Private _Color As Boolean

    Public Sub New(l As ControlCollection, intSeqNo As Integer, blnDotoku As Boolean, blnColor As Boolean, intLines As Integer, x As Single)
        Me.New(l, blnDotoku, blnColor, intLines, x)
    End Sub

    ''' <summary>
    ''' Creates intLines rows at y = P_LineHeight × i; for example, with P_LineHeight 0.2 the fourth
    ''' row starts at 0.6 inch. Every box is added to the report collection l, and all start hidden,
    ''' so only rows that Print fills become visible.
    ''' </summary>
    Public Sub New(l As ControlCollection, blnDotoku As Boolean, blnColor As Boolean, intLines As Integer, x As Single)
        _X = x
        _Color = blnColor
        For i As Integer = 0 To intLines - 1
            Dim y As Single = P_LineHeight * i
            Dim p As New PR_DATA
            p.Bunrui = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, x, y, P_DotokuWidth + P_TangenWidth + P_JisuuWidth, P_LineHeight)
            ' The three boxes are placed at x, x+P_DotokuWidth and x+P_DotokuWidth+P_TangenWidth.
            ' The widths from ReportUnility.SetColWidth must therefore be set before this
            ' constructor runs.
            Dim t() As TextBox = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, blnDotoku, x, y, P_LineHeight)
            p.Dotoku = t(0)
            p.Dotoku.Font = P_道徳内容項目フォント
            p.TangenNm = t(1)
            p.Jisuu = t(2)
            p.Jisuu.Font = P_月別単元配当表時数フォント
            p.Jisuu.Alignment = GrapeCity.ActiveReports.Document.Section.TextAlignment.Center
            ' ShrinkToFit reduces the font of long text so it stays inside the fixed row height.
            For Each b As TextBox In New TextBox() {p.Dotoku, p.TangenNm, p.Jisuu}
                b.VerticalAlignment = GrapeCity.ActiveReports.Document.Section.VerticalTextAlignment.Middle
                b.ShrinkToFit = True
            Next
            Add(p)
        Next
        Unvisible()
    End Sub

    '***************************************************************************
    '機能：全行を非表示
    '***************************************************************************
    Public Sub Unvisible()
        For Each p As PR_DATA In Me
            p.Bunrui.Visible = False
            p.Dotoku.Visible = False
            p.TangenNm.Visible = False
            p.Jisuu.Visible = False
        Next
    End Sub

    '***************************************************************************
    '機能：行事予定の印刷(１行１件、休日は赤、列幅いっぱい)
    '***************************************************************************
    Public Sub Print(yotei As WK_YOTEI, h As Single)
        ' Only as many events as there are rows are printed, and later events are dropped. Each
        ' event uses the full column width, because the ◆ and hours boxes stay hidden.
        For i As Integer = 0 To Math.Min(yotei.Count, Count) - 1
            With Me(i).TangenNm
                .Left = _X
                .Width = P_DotokuWidth + P_TangenWidth + P_JisuuWidth
                .Text = yotei(i).Yotei
                .ForeColor = If(yotei(i).KyujitsuFlg = 1, Color.Red, Color.Black)
                .Visible = True
            End With
        Next
    End Sub

    ''' <summary>
    ''' Passes the subject's own print height kmk.PrintH as h.
    ''' </summary>
    Public Sub Print(kmk As WK_KAMOKU, intMonth As Integer, intMaxLines As Integer)
        Print(kmk, intMonth, intMaxLines, kmk.PrintH)
    End Sub

    '***************************************************************************
    '機能：科目の月の単元の印刷(合計出力の場合は最終行に合計)
    '***************************************************************************
    Public Sub Print(kmk As WK_KAMOKU, intMonth As Integer, intMaxLines As Integer, h As Single)
        ' Rows are filled in TangenInMonth order; units beyond the number of created rows are not
        ' printed.
        Dim lst As List(Of WK_TANGEN) = kmk.TangenInMonth(intMonth)
        For i As Integer = 0 To Math.Min(lst.Count, Count) - 1
            Dim T As WK_TANGEN = lst(i)
            With Me(i)
                .Dotoku.Text = kmk.DotokuText(T)
                ' Without a ◆ column SetColWidth leaves P_DotokuWidth at 0, so this box was
                ' created zero wide and stays hidden.
                .Dotoku.Visible = .Dotoku.Width > 0
                .TangenNm.Left = _X + P_DotokuWidth
                .TangenNm.Width = P_TangenWidth
                .TangenNm.Text = T.TangenNm
                .TangenNm.ForeColor = Color.Black
                .TangenNm.Visible = True
                'この月の時数(年度末を越えた枠は除く)
                Dim intJisuu As Integer = 0
                ' Counts the unit's hour slots in this month and skips slots flagged OverFlow. For
                ' example, slots in months 4, 4 and 5 print 2 for April and 1 for May.
                For Each J As WK_JISUU In T.JISU
                    If J.MONTH = intMonth AndAlso Not J.OverFlow Then intJisuu += 1
                Next
                .Jisuu.Text = intJisuu.ToString()
                .Jisuu.Visible = True
                .Bunrui.BackColor = ColorOf(T)
                ' The band shows only when colouring is on and ColorOf found a match; Color.Empty
                ' means no item applied.
                .Bunrui.Visible = _Color AndAlso .Bunrui.BackColor <> Color.Empty
            End With
        Next

        ' The total row goes at index Math.Max(intMaxLines, 2): the row after the tallest month's
        ' units, and never above the third row. It spans the ◆ and name widths and shows the
        ' month's hour total in the hours box.
        If P_合計出力 Then
            With Me(Math.Max(intMaxLines, 2))
                .TangenNm.Left = _X
                .TangenNm.Width = P_DotokuWidth + P_TangenWidth
                .TangenNm.Text = P_合計タイトル
                .TangenNm.ForeColor = Color.Black
                .TangenNm.Visible = True
                .Jisuu.Text = kmk.TangenJisuu(intMonth).ToString()
                .Jisuu.Visible = True
            End With
        End If
    End Sub

    '***************************************************************************
    '機能：単元の色(選ばれた色付け項目のうち最初に持つもの、無ければ Empty)
    '***************************************************************************
    Private Shared Function ColorOf(T As WK_TANGEN) As Color
        ' With no colouring items chosen, every unit stays uncoloured.
        If P_色付け情報 Is Nothing Then Return Color.Empty
        For i As Integer = 0 To P_色付け情報.Count - 1
            Dim c As NenkanSidoCombo.NenkanSidoComboItem = P_色付け情報(i)
            ' Each item checks either the unit's Bunrii ids or its Dotoku ids, depending on
            ' c.Bunrui. The first match in list order wins, and its position i picks the colour,
            ' so P_ColorTable needs at least as many entries as P_色付け情報.
            If If(c.Bunrui, T.Bunrii, T.Dotoku).Contains(c.ID) Then Return P_ColorTable(i)
        Next
        Return Color.Empty
    End Function

End Class
