Imports ComClass
Imports ComShare.GL
Imports ComTeacher

''' <summary>
''' 科目行の印刷・Excel出力
''' </summary>
Partial Public Class WK_KAMOKU

#Region "印刷"
    '印刷時の位置・幅・高さ(インチ)
    Public Property PrintX As Single = 0
    Public Property PrintW As Single = 0
    Public Property PrintH As Single = 0
    '印刷時の月ごとのフォント
    Public Property PrintFont As New Dictionary(Of Integer, Font)
    'Excel出力の列
    Public Property C1 As Integer = 0
    Public Property C2 As Integer = 0

    '***************************************************************************
    '機能：指定月の中で最大の行数(行事予定は件数、科目は単元数)
    '***************************************************************************
    Public Function GetMaxLines(lstMonth As List(Of Integer)) As Integer
        ' Entry SeqNo 0 is the events row and counts events; other entries count units in each
        ' month. Units of 3, 5 and 2 over three months give 5, and an empty month list gives 0.
        Dim M As Integer = 0
        For Each intMonth As Integer In lstMonth
            M = Math.Max(M, If(SeqNo = 0, YOTEI(intMonth).Count, TangenInMonth(intMonth).Count))
        Next
        Return M
    End Function

    '***************************************************************************
    '機能：道徳の内容項目に結び付いた単元(改行区切り)
    '***************************************************************************
    Public Function TangenText(intDotokuId As Integer) As String
        Dim LST As New List(Of String)
        For Each T As WK_TANGEN In TANGEN
            ' Units appear in TANGEN order; an empty string means no unit is tied to the item.
            If T.Dotoku.Contains(intDotokuId) Then LST.Add(T.TangenNm)
        Next
        Return String.Join(vbCrLf, LST)
    End Function

    '***************************************************************************
    '機能：月の単元のうち道徳の内容項目を持つもの「単元名（A(1) B(2)）」(改行区切り)
    '***************************************************************************
    Public Function TangenDotokuText(intMonth As Integer) As String
        Dim LST As New List(Of String)
        For Each T As WK_TANGEN In TangenInMonth(intMonth)
            ' Only units with at least one moral item appear, in TangenInMonth order.
            If T.Dotoku.Count > 0 Then LST.Add(T.TangenNm & "（" & DotokuText(T) & "）")
        Next
        Return String.Join(vbCrLf, LST)
    End Function

    '***************************************************************************
    '機能：単元の道徳内容項目のねらい(空白区切り)
    '***************************************************************************
    Public Function DotokuText(T As WK_TANGEN) As String
        ' Aims come out in the order of the current grade's item list, not the unit's id order.
        ' Ids not found for N_NEN are skipped, and the table comes from clsGlobal.C_TCN.
        Dim LST As List(Of TC_DOTOKU_NAIYO_KOMOKU) = clsGlobal.C_TCN.L_TC_DOTOKU_NAIYO_KOMOKU.FindListByNen(N_NEN)
        Dim NERAI As New List(Of String)
        For Each D As TC_DOTOKU_NAIYO_KOMOKU In LST
            If T.Dotoku.Contains(D.DotokuId) Then NERAI.Add(D.Nerai)
        Next
        Return String.Join(" ", NERAI)
    End Function
#End Region

#Region "Excel出力"
    '***************************************************************************
    '機能：Excel出力(月別単元配当表)：列 C から(行事予定は１列、科目は◆・単元・時の３列)、
    '      intRow～intRow+1 が見出し、その下に月ごとに N_KAMOKU.GetDataCount 行ずつ
    '***************************************************************************
    Public Sub OutputExcel(xls As ExcelUtility, blnDotoku As Boolean, intRow As Integer, C As Integer)
        ' C9 is the last column used: C for the events row, and C+2 for a subject's ◆, unit and
        ' hours.
        Dim C9 As Integer = If(SeqNo = 0, C, C + 2)
        With xls
            '見出し
            .SetValue(intRow, C, False, True, KamokuNm)
            ' The events heading merges down over both heading rows. A subject heading merges
            ' across its three columns on the first row only, leaving the second row for the
            ' labels.
            .CellMerge(intRow, C, If(SeqNo = 0, intRow + 1, intRow), C9)
            .Box(intRow, C, intRow + 1, C9, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
            .HorizontalAlignment(intRow, C) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
            .VerticalAlignment(intRow, C) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
            .BackColor(intRow, C) = P_月など背景色
            If SeqNo <> 0 Then
                Dim HD() As String = {If(blnDotoku, "◆", ""), "単元", "時"}
                For i As Integer = 0 To 2
                    .SetValue(intRow + 1, C + i, False, True, HD(i))
                    .HorizontalAlignment(intRow + 1, C + i) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
                    .BackColor(intRow + 1, C + i) = P_月など背景色
                    .Box(intRow + 1, C + i, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
                Next
            End If

            '月ごと
            Dim R As Integer = intRow + 2
            For Each intMonth As Integer In N_MONTH.PrintMonths()
                ' N comes from the whole subject list rather than this entry, so each month block
                ' has the same height in every column and the blocks line up; rows beyond this
                ' entry's data stay empty inside the border.
                Dim N As Integer = N_KAMOKU.GetDataCount(intMonth)
                If SeqNo = 0 Then
                    Dim Y As WK_YOTEI = YOTEI(intMonth)
                    For i As Integer = 0 To Y.Count - 1
                        .SetValue(R + i, C, False, True, Y(i).Yotei)
                        .FontSize(R + i, C) = E_月縦データフォントサイズ
                    Next
                Else
                    Dim LST As List(Of WK_TANGEN) = TangenInMonth(intMonth)
                    For i As Integer = 0 To LST.Count - 1
                        If blnDotoku Then .SetValue(R + i, C, False, True, DotokuText(LST(i)))
                        .SetValue(R + i, C + 1, False, True, LST(i).TangenNm)
                        'この月の時数(年度末を越えた枠は除く)
                        Dim intJisuu As Integer = 0
                        ' Counted the same way as in the printed column: slots flagged OverFlow
                        ' are excluded.
                        For Each J As WK_JISUU In LST(i).JISU
                            If J.MONTH = intMonth AndAlso Not J.OverFlow Then intJisuu += 1
                        Next
                        .SetValue(R + i, C + 2, False, False, intJisuu.ToString())
                        For k As Integer = 0 To 2
                            .FontSize(R + i, C + k) = E_月縦データフォントサイズ
                        Next
                    Next
                    ' The total uses the block's last row R+N−1, so N must leave a row below the
                    ' units; a thin border is set across that row from C to C9.
                    If P_合計出力 Then
                        .SetValue(R + N - 1, C + 1, False, True, P_合計タイトル)
                        .SetValue(R + N - 1, C + 2, False, False, TangenJisuu(intMonth).ToString())
                        .Over(R + N - 1, C, R + N - 1, C9, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
                    End If
                End If
                .Box(R, C, R + N - 1, C9, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
                ' The next month's block starts directly below this one.
                R += N
            Next
        End With
    End Sub

    '***************************************************************************
    '機能：Excel出力(道徳内容項目別)：列 C1 の intRow～intRow+2 に科目名と準拠名
    '***************************************************************************
    Public Sub OutputExcel(xls As ExcelUtility, CL As CL, intRow As Integer)
        ' When Junkyo is empty or "99", the subject name merges over all three rows. Otherwise the
        ' name keeps the first row and SeiNm merges over the two rows below.
        Dim blnJunkyo As Boolean = Not (String.IsNullOrEmpty(Junkyo) OrElse Junkyo = "99")
        With xls
            .SetValue(intRow, C1, False, True, KamokuNm)
            .CellMerge(intRow, C1, If(blnJunkyo, intRow, intRow + 2), C1)
            If blnJunkyo Then
                .SetValue(intRow + 1, C1, False, True, SeiNm)
                .CellMerge(intRow + 1, C1, intRow + 2, C1)
                .HorizontalAlignment(intRow + 1, C1) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
                .BackColor(intRow + 1, C1) = P_月など背景色
            End If
            .HorizontalAlignment(intRow, C1) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
            .VerticalAlignment(intRow, C1) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
            .BackColor(intRow, C1) = P_月など背景色
            .Box(intRow, C1, intRow + 2, C1, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
        End With
    End Sub
#End Region

End Class
