Imports ComTeacher

''' <summary>
''' 単元1件
''' </summary>
Partial Public Class WK_TANGEN
    '科目
    Public Property KMK As WK_KAMOKU = Nothing
    '教科書単元データ
    Public Property KYO As TC_KYOUKASHO_TANGEN = Nothing
    '単元名
    Public Property TangenNm As String = String.Empty
    '自作 = 1
    Public Property Jisaku As Integer = 0
    '分割単元
    Public Property BunkatuFlag As Boolean = False
    '分割元
    Public Property BunkatuMoto As WK_TANGEN = Nothing
    '分類項目ID
    Public Property Bunrii As New List(Of Integer)
    '道徳内容項目ID
    Public Property Dotoku As New List(Of Integer)
    ''' <summary>
    ''' Selected switches the panel fill and border colors in WK_KAMOKU.DrawTangen.
    ''' </summary>
    Public Property Selected As Boolean = False
    Public Property Current As Boolean = False
    '領域(科目行内の座標)
    Public Property Box As Rectangle
    '使用する時数枠
    Public Property JISU As New List(Of WK_JISUU)

    '時数(KYO.Jisuu も合わせる)
    Private _Jisuu As Decimal = 0
    ''' <summary>
    ''' Setting hours also writes KYO.Jisuu when KYO is set. KYO assigned afterward does not receive
    ''' the value.
    ''' </summary>
    Public Property Jisuu As Decimal
        Get
            Return _Jisuu
        End Get
        Set(value As Decimal)
            _Jisuu = value
            If KYO IsNot Nothing Then KYO.Jisuu = value
        End Set
    End Property
End Class
