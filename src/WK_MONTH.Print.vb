''' <summary>
''' 月の列の印刷位置(インチ)
''' </summary>
Partial Public Class WK_MONTH
    Public Property PrintX As Single = 0
    Public Property PrintW As Single = 0
    Public Property PrintH As Single = 0
End Class

''' <summary>
''' 月の列全体の印刷位置：PrintX1～PrintX2 が月、PrintX2～PrintX3 が時数、PrintX3～PrintX4 が標準時数
''' </summary>
Partial Public Class DIC_MONTH
    Public Property PrintX1 As Single = 0
    Public Property PrintX2 As Single = 0
    Public Property PrintX3 As Single = 0
    Public Property PrintX4 As Single = 0

    '***************************************************************************
    '機能：印刷・出力する月(授業日数のある月、C_授業日数ゼロ月なら全月)
    '***************************************************************************
    Public Function PrintMonths() As List(Of Integer)
        Dim LST As New List(Of Integer)
        For Each intMonth As Integer In Keys
            ' A month is kept when it has class days or when C_授業日数ゼロ月 is set. These are the same
            ' months that DIC_MONTH.Create gives a nonzero width, and the result follows the order
            ' of Keys.
            If C_授業日数ゼロ月 OrElse Me(intMonth).DAYS <> 0 Then LST.Add(intMonth)
        Next
        Return LST
    End Function
End Class
