' Lays out one month row of a table whose columns are subjects, the crosswise form of the
' month-column layout. The constructor keys one item list per subject by SeqNo and gives every
' list the largest subject line count plus one, but at least three. It then builds zero-height
' vertical edges, dotted dividers for each non-schedule column, hidden horizontal rules and a
' bottom rule. Print writes the month heading, refills each subject's list for that month and
' sizes all lines to the month's PrintH. Every subject passed to Print must have been given to the
' constructor, since each is looked up by SeqNo.
Imports GrapeCity.ActiveReports.SectionReportModel

Imports System.Drawing

''' <summary>
''' 月縦印刷データクラス
''' </summary>
''' <remarks></remarks>
Public Class DIC_PR_月縦
    Inherits Dictionary(Of Integer, LIST_PR_DATA)

#Region "プライベート変数"

    Private _LineV As New List(Of Line)
    Private _LineH As Line
    Private _LineD As New List(Of Line)
    Private _LineN As New List(Of Line)
    Private _LineT As New List(Of Line)

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal l As ControlCollection, ByVal lstKamoku As LIST_KAMOKU, ByVal lstMonth As List(Of Integer), ByVal blnDotoku As Boolean, ByVal blnCOlor As Boolean)

        Dim Lines As Integer = 0
        For Each kmk As WK_KAMOKU In lstKamoku
            ' One slot is always added on top of a subject's maximum over the months, whatever
            ' P_合計出力 is; a maximum of 1 becomes 2 and then the floor of 3.
            Dim intLines As Integer = kmk.GetMaxLines(lstMonth) + 1
            If intLines > Lines Then Lines = intLines
        Next
        If Lines < 3 Then Lines = 3

        '各科目のｵﾌﾞｼﾞｪｸﾄ作成
        For Each kmk As WK_KAMOKU In lstKamoku
            Dim dat As New LIST_PR_DATA(l, kmk.SeqNo, blnDotoku, blnCOlor, Lines, kmk.PrintX)
            ' Dictionary.Add throws if two subjects share a SeqNo.
            Me.Add(kmk.SeqNo, dat)
        Next

        'ﾗｲﾝｵﾌﾞｼﾞｪｸﾄ作成（縦線）
        Dim lstX As New List(Of Single)
        lstX.Add(0)
        For Each kmk As WK_KAMOKU In lstKamoku
            lstX.Add(kmk.PrintX)
        Next
        lstX.Add(lstKamoku.PrintX2)
        'ﾃｷｽﾄ符号(A)用
        lstX.Add(lstKamoku.PrintX3)
        lstX.Add(lstKamoku.PrintX4)

        For idx As Integer = 0 To lstX.Count - 1
            Dim lne As Line = ReportUnility.CreateLine(l, lstX(idx), 0, lstX(idx), 0, LineStyle.Solid)
            _LineV.Add(lne)
        Next

        '点線(A),符号(A)
        Dim intStart As Integer = 1
        ' When the first subject is the schedule row (SeqNo 0), its column gets no dividers and
        ' the rules start at the next edge; a schedule plus three subjects gives eight X positions
        ' and pairs for indexes 2 to 4.
        If lstKamoku(0).SeqNo = 0 Then intStart = 2
        For idx As Integer = intStart To lstX.Count - 4
            Dim lineDotoku As Line = ReportUnility.CreateLine(l, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth, 0, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth, 0, LineStyle.Dot)
            Dim lineTangen As Line = ReportUnility.CreateLine(l, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth + NenkanSidoGlobals.P_TangenWidth, 0, lstX(idx) + NenkanSidoGlobals.P_DotokuWidth + NenkanSidoGlobals.P_TangenWidth, 0, LineStyle.Dot)
            _LineD.Add(lineDotoku)
            _LineN.Add(lineTangen)
        Next

        '横線
        For idx As Integer = 1 To Lines
            ' Rules run from the first non-schedule column edge to PrintX2.
            Dim hline As Line = ReportUnility.CreateLine(l, lstX(intStart), 0, lstKamoku.PrintX2, 0, LineStyle.Dot)
            hline.Visible = False
            _LineT.Add(hline)
        Next

        'ライン
        _LineH = ReportUnility.CreateLine(l, 0, 0, lstKamoku.PrintX4, 0, LineStyle.Solid)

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
        For Each intKey As Integer In Keys
            Dim dat As LIST_PR_DATA = Me(intKey)
            For Each lp As PR_DATA In dat
                lp.TangenNm = Nothing
                lp.Dotoku = Nothing
                lp.Jisuu = Nothing
                lp.Bunrui = Nothing
            Next
            dat.Clear()
        Next

        'ディクショナリのClear
        Me.Clear()

    End Sub

#End Region

#Region "Unvisible"

    ''' <summary>
    ''' 表示不可処理
    ''' </summary>
    ''' <param name="intSeqNo"></param>
    ''' <remarks></remarks>
    Public Sub Unvisible(ByVal intSeqNo As Integer)
        Dim dat As LIST_PR_DATA = Me(intSeqNo)
        dat.Unvisible()
        ' Hides every horizontal rule, not only those in this subject's column.
        For Each mLine As Line In _LineT
            mLine.Visible = False
        Next
    End Sub

#End Region

#Region "印刷処理"

    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="intMonth">月</param>
    ''' <param name="lstKamoku">科目データ</param>
    ''' <remarks></remarks>
    Public Function Print(ByVal intMonth As Integer, ByVal lstKamoku As LIST_KAMOKU, ByVal hd As TextBox) As Single

        '表頭の印字
        If intMonth >= 10 Then
            ' Two-digit months stay as they are and single digits become full-width, so 4 prints
            ' as "４" above 月.
            hd.Text = intMonth.ToString() & vbCrLf & "月"
        Else
            hd.Text = StrConv(intMonth.ToString(), VbStrConv.Wide) & vbCrLf & "月"
        End If

        '出力最大行数の取得
        Dim lngHedder As Integer = lstKamoku.GetMaxLines(intMonth)
        Dim mon As WK_MONTH = NenkanSidoGlobals.N_MONTH(intMonth)

        ' Each subject is hidden and then refilled: the schedule from its YOTEI entry, the others
        ' with the shared lngHedder, so the columns line up.
        For Each kmk As WK_KAMOKU In lstKamoku

            '非表示期間の解除
            Unvisible(kmk.SeqNo)

            Dim dat As LIST_PR_DATA = Me(kmk.SeqNo)
            If kmk.SeqNo = 0 Then
                '予定データの印字処理
                Dim yotei As WK_YOTEI = kmk.YOTEI(intMonth)
                dat.Print(yotei, mon.PrintH)
            Else
                dat.Print(kmk, intMonth, lngHedder, mon.PrintH)
            End If
        Next

        '縦線の高さを更新
        If lngHedder < 3 Then lngHedder = 3
        ' Unlike the month-column layout, every vertical edge stays visible and the rules below
        ' are shown for every month.
        For Each vLine As Line In _LineV
            vLine.Y2 = mon.PrintH
        Next
        For Each dLine As Line In _LineD
            dLine.Y2 = mon.PrintH
            If NenkanSidoGlobals.P_合計出力 = True Then dLine.Y2 -= NenkanSidoGlobals.P_LineHeight
        Next
        For Each nLine As Line In _LineN
            nLine.Y2 = mon.PrintH
        Next

        '横線
        Dim sngY As Single = NenkanSidoGlobals.P_LineHeight
        ' Rules sit at whole multiples of P_LineHeight; lngHedder must not exceed the Lines count
        ' given to the constructor.
        For idx As Integer = 0 To lngHedder - 1
            _LineT(idx).Visible = True
            _LineT(idx).Y1 = sngY
            _LineT(idx).Y2 = sngY
            sngY += NenkanSidoGlobals.P_LineHeight
        Next

        '実線ラインを設定対象行の最終行下部に
        _LineH.Y1 = mon.PrintH
        _LineH.Y2 = mon.PrintH

        Return mon.PrintH + NenkanSidoConst.P_線の半分

    End Function

#End Region

End Class
