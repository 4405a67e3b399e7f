' Lays out one subject row of a table whose columns are months. The constructor sizes the row to
' the largest line count over the months and creates one item list per month, keyed by month
' number. It also builds zero-height vertical edges, dotted dividers for each month, hidden
' horizontal rules and a bottom rule. Print fills each kept month's list with either schedule data
' or subject data, then stretches the lines to PrintH and places the bottom rule. Unvisible runs
' before each month is refilled and hides that month's items and every horizontal rule.
Imports GrapeCity.ActiveReports.SectionReportModel

Imports System.Drawing

''' <summary>
''' 月横印刷データクラス
''' </summary>
''' <remarks></remarks>
Public Class DIC_PR_月横
    Inherits Dictionary(Of Integer, LIST_PR_DATA)

#Region "プライベート変数"

    Private _LineV As New List(Of Line)
    Private _LineH As Line
    ''' <summary>
    ''' Dotted dividers at each month column's start plus P_DotokuWidth.
    ''' </summary>
    Private _LineD As New List(Of Line)
    ''' <summary>
    ''' Dotted dividers a further P_TangenWidth to the right of the matching _LineD divider.
    ''' </summary>
    Private _LineN As New List(Of Line)
    ''' <summary>
    ''' Horizontal rules between text lines, one per line slot, hidden until a subject row is
    ''' printed.
    ''' </summary>
    Private _LineT As New List(Of Line)

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal l As ControlCollection, ByVal lstKamoku As LIST_KAMOKU, ByVal lstMonth As List(Of Integer), ByVal blnDotoku As Boolean, ByVal blnCOlor As Boolean)

        '最大行数の取得
        Dim lngLines As Integer = 0
        ' The row gets as many line slots as the busiest month, one more when P_合計出力 is True, and
        ' never fewer than three: a maximum of 2 with P_合計出力 gives 3, a maximum of 5 gives 6.
        Dim intLines As Integer = 0
        For Each intMonth As Integer In lstMonth
            intLines = lstKamoku.GetMaxLines(intMonth)
            If intLines > lngLines Then lngLines = intLines
        Next
        If NenkanSidoGlobals.P_合計出力 = True Then lngLines += 1
        If lngLines < 3 Then lngLines = 3

        '各月のｵﾌﾞｼﾞｪｸﾄ作成
        Dim mon As WK_MONTH = Nothing
        ' Every month in lstMonth gets an item list, even one filtered out of the column edges
        ' below.
        For Each intMonth As Integer In lstMonth
            mon = NenkanSidoGlobals.N_MONTH(intMonth)
            Dim lst As New LIST_PR_DATA(l, blnDotoku, blnCOlor, lngLines, mon.PrintX)
            Me.Add(intMonth, lst)
        Next

        'ラインオブジェクト作成（縦線）
        Dim lstX As New List(Of Single)
        ' X positions are the left edge, each kept month's PrintX, then PrintX2, PrintX3 and
        ' PrintX4.
        lstX.Add(0)
        For Each intMonth As Integer In lstMonth
            mon = NenkanSidoGlobals.N_MONTH(intMonth)
            If NenkanSidoConst.C_授業日数ゼロ月 = True OrElse mon.DAYS <> 0 Then lstX.Add(mon.PrintX)
        Next
        lstX.Add(NenkanSidoGlobals.N_MONTH.PrintX2)
        'ﾃｷｽﾄ符号(A)用
        lstX.Add(NenkanSidoGlobals.N_MONTH.PrintX3)
        lstX.Add(NenkanSidoGlobals.N_MONTH.PrintX4)

        For intidx As Integer = 0 To lstX.Count - 1
            Dim lne As Line = ReportUnility.CreateLine(l, lstX(intidx), 0, lstX(intidx), 0, LineStyle.Solid)
            _LineV.Add(lne)
        Next

        '点線(A),符号(A)
        For idx As Integer = 1 To lstX.Count - 4
            ' Indexes 1 to Count-4 cover only the month starts; with three kept months Count is 7
            ' and pairs are made for indexes 1 to 3.
            Dim lineDotoku As Line = ReportUnility.CreateLine(l, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth, 0, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth, 0, LineStyle.Dot)
            Dim lineTangen As Line = ReportUnility.CreateLine(l, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth + NenkanSidoGlobals.P_TangenWidth, 0, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth + NenkanSidoGlobals.P_TangenWidth, 0, LineStyle.Dot)
            _LineD.Add(lineDotoku)
            _LineN.Add(lineTangen)
        Next
        '横線変更分−前倒し　2008/9/30
        For idx As Integer = 1 To lngLines
            ' Rules span PrintX1 to PrintX2, and their count equals the row's line slots, which
            ' bounds the index used in Print.
            Dim hline As Line = ReportUnility.CreateLine(l, NenkanSidoGlobals.N_MONTH.PrintX1, 0, NenkanSidoGlobals.N_MONTH.PrintX2, 0, LineStyle.Dot)
            hline.Visible = False
            _LineT.Add(hline)
        Next

        'ラインオブジェクト作成（ヘッダー）
        _LineH = ReportUnility.CreateLine(l, 0, 0, NenkanSidoGlobals.N_MONTH.PrintX4, 0, LineStyle.Solid)

    End Sub

#End Region

#Region "Clear"

    ''' <summary>
    ''' データクリア
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData()

        'ラインインスタンスの解除
        _LineH = Nothing
        _LineD.Clear()
        _LineN.Clear()
        _LineT.Clear()
        _LineV.Clear()

        'オブジェクトインスタンスの解除
        For Each intMonth As Integer In Keys
            Dim lst As LIST_PR_DATA = Me(intMonth)
            For Each lp As PR_DATA In lst
                lp.TangenNm = Nothing
                lp.Dotoku = Nothing
                lp.Jisuu = Nothing
                lp.Bunrui = Nothing
            Next
            lst.Clear()
        Next

        'ディクショナリのClear
        Me.Clear()

    End Sub

#End Region

#Region "Unvisible"

    ''' <summary>
    ''' 表示不可処理
    ''' </summary>
    ''' <param name="intMonth"></param>
    ''' <remarks></remarks>
    Public Sub Unvisible(ByVal intMonth As Integer)
        Dim lst As LIST_PR_DATA = Me(intMonth)
        lst.Unvisible()
        ' Hides every horizontal rule, not only those of this month.
        For Each Ln As Line In _LineT
            Ln.Visible = False '横線変更分−前倒し　2008/9/30
        Next
    End Sub

#End Region

#Region "印刷処理"

    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="DAT">印刷ﾃﾞｰﾀ</param>
    ''' <remarks></remarks>
    Public Function Print(ByVal DAT As WK_KAMOKU, ByVal lstMonth As List(Of Integer), ByVal hd As TextBox) As Single

        '表頭の印字
        hd.Text = NenkanSidoUtility.TateString(DAT.KamokuNm)

        '出力最大行数の取得
        Dim lngHedder As Integer = DAT.GetMaxLines(lstMonth)

        '横線線分の長さを更新
        For Each intMonth As Integer In lstMonth

            Dim mon As WK_MONTH = NenkanSidoGlobals.N_MONTH(intMonth)
            ' Only months that have a column edge are refilled; the items of other months are left
            ' untouched.
            If NenkanSidoConst.C_授業日数ゼロ月 = True OrElse mon.DAYS <> 0 Then

                '非表示期間の解除
                Unvisible(intMonth)

                '縦方向の現在の印字位置の設定
                Dim lst As LIST_PR_DATA = Me(intMonth)
                ' SeqNo 0 is the schedule row, printed from the month's YOTEI entry at PrintH;
                ' other rows pass the shared lngHedder, so every month uses the same line count.
                If DAT.SeqNo = 0 Then
                    '予定データの印字処理
                    Dim yotei As WK_YOTEI = DAT.YOTEI(intMonth)
                    lst.Print(yotei, DAT.PrintH)
                Else
                    lst.Print(DAT, intMonth, lngHedder)
                End If
            End If

        Next

        '縦線の高さを更新
        If lngHedder < 3 Then lngHedder = 3
        ' Y1 stays 0, so each edge runs from the section top down to PrintH.
        For Each Ln As Line In _LineV
            Ln.Y2 = DAT.PrintH
        Next
        ' The schedule row hides the PrintX3 edge and leaves the dotted dividers and horizontal
        ' rules as they are; the Unvisible calls have already hidden the rules. A subject row
        ' shows the edge again.
        If DAT.SeqNo = 0 Then
            _LineV(_LineV.Count - 2).Visible = False
        Else
            _LineV(_LineV.Count - 2).Visible = True
            For Each Ln As Line In _LineD
                Ln.Y2 = DAT.PrintH
                ' When P_合計出力 is True these dividers stop one P_LineHeight above the bottom.
                If NenkanSidoGlobals.P_合計出力 = True Then Ln.Y2 -= NenkanSidoGlobals.P_LineHeight
            Next
            For Each Ln As Line In _LineN
                Ln.Y2 = DAT.PrintH
            Next
        End If

        '横線
        If DAT.SeqNo <> 0 Then
            ' Rules sit at whole multiples of P_LineHeight; with lngHedder raised to 3 they sit at
            ' 1, 2 and 3 line heights, and lngHedder must not exceed the constructor's rule count.
            Dim sngY As Single = NenkanSidoGlobals.P_LineHeight
            For idx As Integer = 0 To lngHedder - 1
                _LineT(idx).Visible = True
                _LineT(idx).Y1 = sngY
                _LineT(idx).Y2 = sngY
                sngY += NenkanSidoGlobals.P_LineHeight
            Next
        End If

        'ライン
        _LineH.Y1 = DAT.PrintH
        _LineH.Y2 = DAT.PrintH

        ' The caller gets the Y that is P_線の半分 below the bottom rule.
        Return DAT.PrintH + NenkanSidoConst.P_線の半分

    End Function

#End Region

End Class
