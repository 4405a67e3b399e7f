Imports ComShare.GL
Imports ComClass
Imports ComTeacher

''' <summary>
''' 初期値に戻す：この学年の単元を教科書マスタの単元に置き換える(自作・分割単元は消える)
''' </summary>
Public Class F_InitTangen
    Inherits ComControl.ComHimaSubFormA

#Region "フィールド"

    ''' <summary>
    ''' 表示前に設定すること
    ''' </summary>
    Public P_TCN As TCN
    Public P_CL As CL
    Public P_FX As ComTangen.FX

#End Region

#Region "処理"

    Public Sub New()
        Me.ClientSize = New Size(521, 200)
        Me.Controls.Add(New Label With {.AutoSize = True, .Location = New Point(39, 40), .Font = New Font("メイリオ", 9.75!),
            .Text = "この学年の単元を教科書の単元に戻しますか？" & vbCrLf & "自作単元・分割した単元・時数の変更は消えます。"})
        ' OK は処理のあとで閉じる
        btnOK.DialogResult = DialogResult.None
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Me.TitleString = "初期値に戻す"
    End Sub

    ''' <summary>
    ''' OK：学年 N_NEN の単元とその分類・道徳を教科書マスタから作り直す
    ''' </summary>
    Private Sub btnOK_Click() Handles btnOK.Click
        単元消去(P_TCN)
        For Each T In PRJ_Syuuan.CLS_Syuuan.教科書単元(P_FX, P_CL, N_NEN).OrderBy(Function(x) x.SubjectSeqNo).ThenBy(Function(x) x.HyojiJun)
            単元追加(P_TCN, P_FX, T)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    '学年 N_NEN の単元と分類・道徳を消す
    Friend Shared Sub 単元消去(TCN As TCN)
        TCN.L_TC_KYOUKASHO_TANGEN.ClearByNen(N_NEN)
        TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.ClearByNen(N_NEN)
        TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.ClearByNen(N_NEN)
    End Sub

    '今年度の単元として加え、教科書の分類・道徳の関連付けを写す
    Friend Shared Sub 単元追加(TCN As TCN, FX As ComTangen.FX, T As TC_KYOUKASHO_TANGEN)
        T.Nendo = clsGlobal.G_Nendo
        TCN.L_TC_KYOUKASHO_TANGEN.Add(T)
        If T.JisakuFlg = 1 Then Exit Sub
        For Each B In FX.L_BUNRUI.Where(Function(x) x.Nen = T.Nen AndAlso x.KyoukashoTangenCd = T.KyoukashoTangenCd)
            TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.Add(New TC_KYOKASHO_BUNRUI_KOMOKU With {.Nen = T.Nen, .KyoukashoTangenCd = T.KyoukashoTangenCd, .BunkatuNo = T.BunkatuNo, .BunruiId = B.BunruiId})
        Next
        For Each D In FX.L_DOTOKU.Where(Function(x) x.Nen = T.Nen AndAlso x.KyoukashoTangenCd = T.KyoukashoTangenCd)
            TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.Add(New TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU With {.Nen = T.Nen, .KyoukashoTangenCd = T.KyoukashoTangenCd, .BunkatuNo = T.BunkatuNo, .DotokuId = D.DotokuId})
        Next
    End Sub

#End Region

End Class
