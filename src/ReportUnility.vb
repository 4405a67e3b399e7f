Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' 帳票部品の作成と列幅の計算（位置・大きさはインチ）
''' </summary>
Public Class ReportUnility

    '余白(1/100インチ)
    Public Shared 時系列余白 As New Padding(3, 3, 3, 0)
    Public Shared 内容項目別余白 As New Padding(3, 3, 3, 0)

    '***************************************************************************
    '機能：線を作成してコレクションに加える
    '***************************************************************************
    Public Shared Function CreateLine(l As ControlCollection, x1 As Single, y1 As Single, x2 As Single, y2 As Single, style As LineStyle) As Line
        Dim ln As New Line With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .LineStyle = style}
        l.Add(ln)
        Return ln
    End Function

    '***************************************************************************
    '機能：テキストボックスを作成してコレクションに加える
    '***************************************************************************
    Public Shared Function CreateTextBox(l As ControlCollection, f As Font, x As Single, y As Single, w As Single, h As Single) As TextBox
        Dim t As New TextBox With {.Font = f, .Left = x, .Top = y, .Width = w, .Height = h}
        l.Add(t)
        Return t
    End Function

    '***************************************************************************
    '機能：１行分のテキストボックス {◆(道徳のみ表示), 単元, 時} を作成
    '***************************************************************************
    Public Shared Function CreateTextBox(l As ControlCollection, f As Font, blnDotoku As Boolean, x As Single, y As Single, h As Single) As TextBox()
        ' The three boxes sit edge to edge from x. The ◆ box is created even when blnDotoku is
        ' False, but it is hidden, and SetColWidth has then made it zero wide.
        Dim t(2) As TextBox
        t(0) = CreateTextBox(l, f, x, y, P_DotokuWidth, h)
        t(0).Visible = blnDotoku
        t(1) = CreateTextBox(l, f, x + P_DotokuWidth, y, P_TangenWidth, h)
        t(2) = CreateTextBox(l, f, x + P_DotokuWidth + P_TangenWidth, y, P_JisuuWidth, h)
        Return t
    End Function

    '***************************************************************************
    '機能：各列幅の計算(月別単元配当表)：科目列幅を返し、◆・単元・時の幅を設定する
    '***************************************************************************
    Public Shared Function CalculateColWidth(lst As LIST_KAMOKU, blnDotoku As Boolean) As Single
        ' The width left after the month column and two total columns is split equally among all
        ' entries in lst. For example, 10 inches over 5 entries gives 2 inches per column.
        Dim ColW As Single = (P_印刷範囲幅 - P_月縦月幅 - P_月別単元配当表合計幅 * 2) / lst.Count
        SetColWidth(ColW, blnDotoku)
        Return ColW
    End Function

    '***************************************************************************
    '機能：１列(幅 ColW)を◆・単元・時に分ける
    '***************************************************************************
    Public Shared Sub SetColWidth(ColW As Single, blnDotoku As Boolean)
        ' These are shared values read by CreateTextBox and LIST_PR_DATA, so they must be set
        ' before rows are created. The ◆ width starts at 0 and stays 0 without a ◆ column.
        P_DotokuWidth = 0
        ' The ◆ share of the column is clamped between P_道徳幅最小 and P_道徳幅最大. The hours share is
        ' capped at P_時数幅最大, and the unit name gets whatever width remains.
        If blnDotoku Then P_DotokuWidth = Math.Min(Math.Max(ColW * P_道徳幅割合, P_道徳幅最小), P_道徳幅最大)
        P_JisuuWidth = Math.Min(ColW * P_時数幅割合, P_時数幅最大)
        P_TangenWidth = ColW - P_DotokuWidth - P_JisuuWidth
    End Sub

End Class
