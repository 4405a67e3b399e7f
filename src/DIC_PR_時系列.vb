' Builds, for one row of a time-series table, a print item per month and the ruling lines around
' them, using ActiveReports controls. The constructor adds an item for each month whose DAYS is
' nonzero, or for every month when C_授業日数ゼロ月 is True. It also creates one vertical line per column
' edge and two horizontal rules, all at zero height. Print places every month item at a given Y,
' stretches the vertical lines over the row and sets the bottom rule. It returns the Y just below
' that rule.
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Drawing

''' <summary>
''' PR_時系列クラス
''' </summary>
''' <remarks></remarks>
Public Class DIC_PR_時系列
    Inherits Dictionary(Of Integer, PR_時系列)

#Region "プライベート変数"

    ''' <summary>
    ''' Vertical column edges, in the order of the X positions built in the constructor; index 1 is
    ''' the edge right of the subject column.
    ''' </summary>
    Private _LineV As New List(Of Line)
    Private _LineH1 As Line
    ''' <summary>
    ''' Bottom rules: the first is always shown, the second only for subject code 11, where the two
    ''' make a double line.
    ''' </summary>
    Private _LineH2 As Line

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal l As ControlCollection, ByVal lstMonth As List(Of Integer))

        For Each intMonth As Integer In lstMonth

            Dim mon As WK_MONTH = NenkanSidoGlobals.N_MONTH(intMonth)
            ' Uses the same month filter as the vertical-line loop below, so each item has a
            ' matching column edge.
            If NenkanSidoConst.C_授業日数ゼロ月 = True OrElse mon.DAYS <> 0 Then
                Dim dat As New PR_時系列(l, intMonth)
                '印刷ディクショナリの作成
                Me.Add(intMonth, dat)
            End If

        Next intMonth

        'ラインオブジェクト作成（縦線）
        Dim lstX As New List(Of Single)
        ' X positions are the left edge, the subject column edge, each kept month's PrintX, then
        ' PrintX2; three kept months give six lines.
        lstX.Add(0)
        lstX.Add(NenkanSidoGlobals.P_道徳時系列科目幅)
        For Each intMonth As Integer In lstMonth
            Dim mon As WK_MONTH = NenkanSidoGlobals.N_MONTH(intMonth)
            If NenkanSidoConst.C_授業日数ゼロ月 = True OrElse mon.DAYS <> 0 Then lstX.Add(mon.PrintX)
        Next
        lstX.Add(NenkanSidoGlobals.N_MONTH.PrintX2)

        For idx As Integer = 0 To lstX.Count - 1
            Dim lne As Line = ReportUnility.CreateLine(l, lstX(idx), 0, lstX(idx), 0, LineStyle.Solid)
            ' Indexes 0 and 2 and the last stay solid and the rest become dotted; with six lines,
            ' 0, 2 and 5 are solid and 1, 3 and 4 are dotted.
            Select Case idx
                Case 0
                Case 2
                Case Else
                    If idx <> lstX.Count - 1 Then lne.LineStyle = LineStyle.Dot
            End Select
            _LineV.Add(lne)
        Next

        'ラインオブジェクト作成（ヘッダー）
        _LineH1 = ReportUnility.CreateLine(l, 0, 0, NenkanSidoGlobals.N_MONTH.PrintX2, 0, LineStyle.Solid)
        ' Both rules span 0 to PrintX2; Print only moves them down and switches style and
        ' visibility.
        _LineH2 = ReportUnility.CreateLine(l, 0, 0, NenkanSidoGlobals.N_MONTH.PrintX2, 0, LineStyle.Solid)
        _LineH2.Visible = False  '２重線（道徳のみに出力）

    End Sub

#End Region

#Region "Clear"

    ''' <summary>
    ''' データクリア
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData()

        'ラインインスタンスの解除
        _LineH1 = Nothing
        _LineH2 = Nothing
        _LineV.Clear()

        'オブジェクトインスタンスの解除
        Dim dat As PR_時系列 = Nothing
        For Each intMonth As Integer In Keys
            dat = Me(intMonth)
            ' Drops each month item's control references before the dictionary is emptied;
            ' afterwards the instance holds no lines or items.
            dat.Rtx = Nothing
            dat.Tbx = Nothing
        Next
        'ディクショナリのClear
        Me.Clear()

    End Sub

#End Region

#Region "Unvisible"

    ''' <summary>
    ''' 表示解除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Unvisible()
        Dim dat As PR_時系列 = Nothing
        For Each intMonth As Integer In Keys
            dat = Me(intMonth)
            dat.Rtx.Visible = False
            dat.Tbx.Visible = False
        Next intMonth
    End Sub

#End Region

#Region "印刷処理"

    ''' <summary>
    ''' 時系列の印刷処理
    ''' </summary>
    ''' <param name="KMK">教科データ</param>
    ''' <param name="blnSolid">実線フラグ</param>
    ''' <param name="sngY">印字位置</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Print(ByVal KMK As WK_KAMOKU, ByVal blnSolid As Boolean, ByVal sngY As Single) As Single

        '時系列科目データの印字処理
        Dim dat As PR_時系列 = Nothing
        For Each intMonth As Integer In Keys
            dat = Me(intMonth)
            dat.Print(KMK, intMonth, sngY)
        Next

        '縦線の高さを更新
        For idx As Integer = 0 To _LineV.Count - 1
            Dim Ln As Line = _LineV(idx)
            ' Edge 1 is hidden when Junkyo is empty or "99"; every other edge spans sngY to sngY
            ' plus PrintH and is shown again.
            If idx = 1 AndAlso (String.IsNullOrEmpty(KMK.Junkyo) OrElse KMK.Junkyo = "99") Then
                Ln.Visible = False
            Else
                Ln.Y1 = sngY
                Ln.Y2 = sngY + KMK.PrintH
                Ln.Visible = True
            End If
        Next

        '２重線
        _LineH2.Y1 = sngY + KMK.PrintH
        ' _LineH2 is moved to the row bottom even when it stays hidden, so the return value is the
        ' bottom plus P_線の半分, or for subject 11 the bottom plus P_２重線間隔 plus P_線の半分.
        _LineH2.Y2 = sngY + KMK.PrintH
        '2011.2.4　時系列科目の実線（１ドット）と中間測定の部分実線（２ドット）の間隔が近いため
        '部分実線の部分を１ドット下げる
        If KMK.SubjectCd = 11 Then
            ' Subject 11 gets a solid rule at the bottom and a second solid rule P_２重線間隔 lower.
            _LineH1.Y1 = sngY + KMK.PrintH
            _LineH1.Y2 = sngY + KMK.PrintH
            _LineH1.LineStyle = LineStyle.Solid
            'ラインオブジェクト作成（１ドット上の実線）
            _LineH2.Y1 = sngY + KMK.PrintH + NenkanSidoConst.P_２重線間隔
            _LineH2.Y2 = sngY + KMK.PrintH + NenkanSidoConst.P_２重線間隔
            _LineH2.LineStyle = LineStyle.Solid
            _LineH2.Visible = True
        Else
            '実線判定フラグでライン設定実施
            If blnSolid = True Then
                ' Other subjects get a single bottom rule, solid or dotted by blnSolid, with the
                ' second rule hidden.
                _LineH1.Y1 = sngY + KMK.PrintH
                _LineH1.Y2 = sngY + KMK.PrintH
                _LineH1.LineStyle = LineStyle.Solid
                _LineH2.Visible = False
            Else
                _LineH1.Y1 = sngY + KMK.PrintH
                _LineH1.Y2 = sngY + KMK.PrintH
                _LineH1.LineStyle = LineStyle.Dot
                _LineH2.Visible = False
            End If
        End If

        '印字位置の返却
        Return _LineH2.Y2 + NenkanSidoConst.P_線の半分

    End Function

#End Region

End Class
