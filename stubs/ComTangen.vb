' Stand-in for the suite's ComTangen library (the textbook master FX), over the plain XML store.
Imports ComTeacher

Namespace ComTangen

    ''' <summary>教科書マスタ（単元と、その分類項目・道徳内容項目）。作成時にすべて読み込む</summary>
    Public Class FX
        Public L_TANGEN As List(Of TC_KYOUKASHO_TANGEN)
        Public L_BUNRUI As List(Of TC_KYOKASHO_BUNRUI_KOMOKU)
        Public L_DOTOKU As List(Of TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU)

        Public Sub New(db As ComLib.DB.clsDB, menu As ComShare.CS.clsCst.メニューNO)
            L_TANGEN = db.Load(Of TC_KYOUKASHO_TANGEN)("TC_KYOUKASHO_TANGEN")
            L_BUNRUI = db.Load(Of TC_KYOKASHO_BUNRUI_KOMOKU)("TC_KYOKASHO_BUNRUI_KOMOKU")
            L_DOTOKU = db.Load(Of TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU)("TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU")
        End Sub
    End Class

End Namespace
