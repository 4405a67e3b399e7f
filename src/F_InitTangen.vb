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
    ''' <summary>
    ''' P_CL and P_FX must be set before OK is pressed. P_FX supplies the master's L_BUNRUI and
    ''' L_DOTOKU links copied in 単元追加.
    ''' </summary>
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
        表示順に追加(P_TCN, P_FX, PRJ_Syuuan.CLS_Syuuan.教科書単元(P_FX, P_CL, N_NEN))
        ' Set here because btnOK's DialogResult is None. Clearing runs before adding, so the
        ' freshly added units and links are not wiped by ClearByNen.
        Me.DialogResult = DialogResult.OK
    End Sub

    '科目連番・表示順(同じなら元の順)に並べて単元追加する
    Friend Shared Sub 表示順に追加(TCN As TCN, FX As ComTangen.FX, L As IEnumerable(Of TC_KYOUKASHO_TANGEN))
        ' Stable insertion sort. An item moves left only past strictly greater keys, so equal keys
        ' keep their input order. For example, input (SubjectSeqNo, HyojiJun) = (2,1), (1,3)a,
        ' (1,3)b becomes (1,3)a, (1,3)b, (2,1).
        Dim LST As New List(Of TC_KYOUKASHO_TANGEN)
        For Each T As TC_KYOUKASHO_TANGEN In L
            Dim i As Integer = LST.Count
            While i > 0 AndAlso (LST(i - 1).SubjectSeqNo > T.SubjectSeqNo OrElse (LST(i - 1).SubjectSeqNo = T.SubjectSeqNo AndAlso LST(i - 1).HyojiJun > T.HyojiJun))
                i -= 1
            End While
            LST.Insert(i, T)
        Next
        For Each T As TC_KYOUKASHO_TANGEN In LST
            単元追加(TCN, FX, T)
        Next
    End Sub

    '学年 N_NEN の単元と分類・道徳を消す
    Friend Shared Sub 単元消去(TCN As TCN)
        TCN.L_TC_KYOUKASHO_TANGEN.ClearByNen(N_NEN)
        TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.ClearByNen(N_NEN)
        ' All three lists are cleared for the same grade, so no category or moral link is left
        ' pointing at a removed unit.
        TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.ClearByNen(N_NEN)
    End Sub

    '今年度の単元として加え、教科書の分類・道徳の関連付けを写す
    Friend Shared Sub 単元追加(TCN As TCN, FX As ComTangen.FX, T As TC_KYOUKASHO_TANGEN)
        ' Every added unit is stamped with the current year clsGlobal.G_Nendo, whatever year the
        ' master unit carried.
        T.Nendo = clsGlobal.G_Nendo
        TCN.L_TC_KYOUKASHO_TANGEN.Add(T)
        ' Units with JisakuFlg 1 are added without any category or moral links.
        If T.JisakuFlg = 1 Then Exit Sub
        For Each B As TC_KYOKASHO_BUNRUI_KOMOKU In FX.L_BUNRUI
            ' Links match on Nen and KyoukashoTangenCd only. The copy takes T's BunkatuNo, so each
            ' split part of a unit gets its own copy of the master's links.
            If B.Nen = T.Nen AndAlso B.KyoukashoTangenCd = T.KyoukashoTangenCd Then
                TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.Add(New TC_KYOKASHO_BUNRUI_KOMOKU With {.Nen = T.Nen, .KyoukashoTangenCd = T.KyoukashoTangenCd, .BunkatuNo = T.BunkatuNo, .BunruiId = B.BunruiId})
            End If
        Next
        For Each D As TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU In FX.L_DOTOKU
            If D.Nen = T.Nen AndAlso D.KyoukashoTangenCd = T.KyoukashoTangenCd Then
                TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.Add(New TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU With {.Nen = T.Nen, .KyoukashoTangenCd = T.KyoukashoTangenCd, .BunkatuNo = T.BunkatuNo, .DotokuId = D.DotokuId})
            End If
        Next
    End Sub

#End Region

End Class
