''' <summary>
''' 1か月分の行事予定
''' </summary>
Partial Public Class WK_YOTEI
    Inherits List(Of WK_YOTEI_ITEM)

    '月
    Public Property MONTH As Integer = 0
    '表示領域
    Public Property Box As Rectangle
    '1行の高さ
    Public Property StringHeight As Integer = 0
    '表示行 {休日フラグ, 文字列}
    Public Property YoteiList As List(Of Object())
    '表示開始行(スクロール)
    Public Property Offset As Integer = 0

    '月の行事予定(改行区切り)
    Public ReadOnly Property Yotei As String
        Get
            ' Lines are joined with CRLF and no separator is added after the last one.
            ' GetHolidayPosition relies on this layout.
            Dim LST As New List(Of String)
            For Each V As WK_YOTEI_ITEM In Me
                LST.Add(V.Yotei)
            Next
            Return String.Join(vbCrLf, LST)
        End Get
    End Property

    '***************************************************************************
    '機能：Yotei 内の休日(blnKyujitsu = True)/休日以外の行の位置 {開始, 長さ}
    '***************************************************************************
    Public Function GetHolidayPosition(blnKyujitsu As Boolean) As List(Of Integer())
        Dim LST As New List(Of Integer())
        ' P tracks each item's start in Yotei by adding its length plus 2 for CRLF. For example,
        ' two 4-character items start at 0 and 6.
        Dim P As Integer = 0
        For Each V As WK_YOTEI_ITEM In Me
            ' An item is chosen when its flag being 1 equals blnKyujitsu, so True gives holiday
            ' lines and False gives all the others.
            If (V.KyujitsuFlg = 1) = blnKyujitsu Then LST.Add(New Integer() {P, V.Yotei.Length})
            P += V.Yotei.Length + vbCrLf.Length
        Next
        Return LST
    End Function
End Class

''' <summary>
''' 行事予定1件
''' </summary>
Partial Public Class WK_YOTEI_ITEM
    Public Property [Date] As Date
    '"dd日　予定"
    Public Property Yotei As String = String.Empty
    '1 = 休日
    Public Property KyujitsuFlg As Integer = 0
End Class

''' <summary>
''' 行事予定のスクロールマーク
''' </summary>
Partial Public Class WK_SCROLL
    ''' <summary>
    ''' AddScrollMark fills in the square, month and direction while drawing.
    ''' </summary>
    Public Property Box As Rectangle
    Public Property MONTH As Integer = 0
    '上向き = True
    Public Property Up As Boolean = False
End Class
