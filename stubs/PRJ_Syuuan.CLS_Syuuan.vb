' Stand-in for the suite's PRJ_Syuuan.CLS_Syuuan (textbook units into the school's unit table).
Imports ComClass
Imports ComShare
Imports ComShare.GL
Imports ComTeacher

Namespace PRJ_Syuuan

    Public Class CLS_Syuuan

        ''' <summary>全学年の計画科目に教科書マスタの単元（と結び付き）を取り込む（その学年の今年度の単元は置き換え）</summary>
        Public Shared Sub FixImportToZenko(db As ComLib.DB.clsDB, fx As ComTangen.FX, tcn As TCN, cl As CL)
            For Each nen In cl.L_JD_MSUBJECT.Select(Function(s) s.Nen).Distinct.ToList
                Dim L = 教科書単元(fx, cl, nen)
                Dim CDS = L.Select(Function(t) t.KyoukashoTangenCd).ToList
                db.Save("TC_KYOUKASHO_TANGEN", L, Function(r) Not (CInt(r("Nendo")) = clsGlobal.G_Nendo AndAlso CInt(r("Nen")) = nen))
                db.Save("TC_KYOKASHO_BUNRUI_KOMOKU", fx.L_BUNRUI.Where(Function(b) b.Nen = nen AndAlso CDS.Contains(b.KyoukashoTangenCd)), Function(r) CInt(r("Nen")) <> nen)
                db.Save("TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU", fx.L_DOTOKU.Where(Function(b) b.Nen = nen AndAlso CDS.Contains(b.KyoukashoTangenCd)), Function(r) CInt(r("Nen")) <> nen)
            Next
        End Sub

        ''' <summary>学年の計画科目（下位科目を含む）ごとの、教科書マスタの単元の今年度分</summary>
        Public Shared Function 教科書単元(fx As ComTangen.FX, cl As CL, nen As Integer) As List(Of TC_KYOUKASHO_TANGEN)
            Dim L As New List(Of TC_KYOUKASHO_TANGEN)
            For Each S In cl.L_JD_MSUBJECT.FindListByNen(nen)
                If S.GetSubKamokuCount = 0 AndAlso S.KeiHyojiFlg = 1 Then Continue For
                ' 下位科目の無い科目は基本科目として扱う
                Dim KMKS = If(S.GetSubKamokuCount = 0, New List(Of JD_MSUBJECT) From {S}, S.SubKamoku)
                For Each K In KMKS
                    Dim seq = clsUtil.科目連番変換(K.SubjectCd, K.SubjectSeqNo, If(K Is S, 1, K.BaseFlg))
                    For Each U In fx.L_TANGEN.Where(Function(x) x.Nen = nen AndAlso x.SubjectCd = K.SubjectCd)
                        L.Add(New TC_KYOUKASHO_TANGEN With {.Nendo = clsGlobal.G_Nendo, .Nen = nen, .SubjectCd = K.SubjectCd,
                              .SubjectSeqNo = seq, .KyoukashoTangenCd = U.KyoukashoTangenCd, .TangenNm = U.TangenNm,
                              .Jisuu = U.Jisuu, .HyojiJun = U.HyojiJun})
                    Next
                Next
            Next
            Return L
        End Function

    End Class

End Namespace
