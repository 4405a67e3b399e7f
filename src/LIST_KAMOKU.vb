' Holds the rows of a subject-by-month planning grid and builds them from the staff and material
' objects: one event row, plus one row per subject or sub-subject for the current grade. It turns
' that data into pixel layouts (row boxes, per-lesson slot widths, wrapped event text), screen
' bitmaps, ActiveReports header controls and Excel header cells. Calls depend on each other in
' order. SetKamokuInfo stores the TCN and CL objects that SetJisuuInfo reads later.
' CreateKamokuImage must run before CreateTangenImage, which sizes its bitmap from P_IMAGE1.
' SetYoteiInfo must fill YOTEI before GetMaxLines or GetDataCount look up a month.
Imports ComClass
Imports ComDB
Imports ComShare
Imports ComShare.GL
Imports ComSys
Imports ComTeacher
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' Each method treats an entry whose SeqNo is 0 as the event row and every other entry as a subject
''' row, so that value decides every layout, print and save path below.
''' </summary>
Public Class LIST_KAMOKU
    Inherits List(Of WK_KAMOKU)

    '科目ﾘｽﾄ情報　画像 2019/12/19
    Public P_IMAGE1 As Bitmap = Nothing

    '単元ﾘｽﾄ情報　画像
    Public P_IMAGE2 As Bitmap = Nothing

    ''' <summary>
    ''' Set only by SetKamokuInfo and read by SetJisuuInfo to get the term structure, so
    ''' SetJisuuInfo needs SetKamokuInfo to have run first.
    ''' </summary>
    Private _TCN As TCN
    ''' <summary>
    ''' Set only by SetKamokuInfo and read by SetJisuuInfo for the period and term lesson counts.
    ''' </summary>
    Private _CL As CL

    '印刷時の位置
    Public Property PrintX1() As Single = 0
    ''' <summary>
    ''' PrintX1 to PrintX4 are the left edges of the first row column, the first total column, the
    ''' second total column and the right edge, in report units; the two SetPrintPosition overloads
    ''' fill them.
    ''' </summary>
    Public Property PrintX2() As Single = 0
    Public Property PrintX3() As Single = 0
    Public Property PrintX4() As Single = 0
    ''' <summary>
    ''' C1 and C2 are the two Excel columns after the row columns, set by OutputExcel and used for
    ''' the total headers.
    ''' </summary>
    Public Property C1() As Integer = 0
    Public Property C2() As Integer = 0

    '***************************************************************************
    '機能：科目情報セット
    '
    '   引数：(IN)TCN           : TCN職員クラス
    '       ：(IN)CL            : CL資料クラス
    '　　　：(IN)blnCreate     : 選択された科目の情報オブジェクトを作成する場合 true
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetKamokuInfo(ByVal TCN As TCN, ByVal CL As CL, ByVal blnCreate As Boolean)


        '職員クラスの設定
        _TCN = TCN

        '資料クラスの設定
        _CL = CL

        ' When blnCreate is False the existing rows are kept and only their vertical boxes are
        ' recomputed at the end. When True the list is rebuilt from scratch, starting with a
        ' single event row.
        If blnCreate = True Then
            '指定された科目の情報オブジェクトを作成する場合

            'ﾘｽﾄを初期化
            Me.Clear()

            '行事予定科目追加
            Dim KMK As WK_KAMOKU
            ' The event row sets only a name, so it takes the WK_KAMOKU defaults for its other
            ' fields, and later code finds it by SeqNo 0.
            KMK = New WK_KAMOKU
            KMK.KamokuNm = "行事予定"
            Me.Add(KMK)


            '前項目ｺｰﾄﾞ一覧を作成 2005/05/09
            Dim joSubjectCdList As New List(Of Integer)


            Dim joSubKamokuList As Dictionary(Of Integer, Integer)
            joSubKamokuList = CL.L_JD_MSUBJECT.SubjectDictionary(N_NEN)

            ' A subject with no sub-subjects becomes one row. A subject that has sub-subjects
            ' contributes one row per sub-subject and none for itself.
            For Each joMSUBJECT As JD_MSUBJECT In CL.L_JD_MSUBJECT.FindListByNen(N_NEN)
                ' The KeiHyojiFlg exclusion below applies only to subjects without sub-subjects;
                ' sub-subjects are never filtered by it.
                If joMSUBJECT.GetSubKamokuCount = 0 Then

                    '2005/06/28
                    '保健体育科目は除外
                    If joMSUBJECT.KeiHyojiFlg = 1 Then Continue For

                    '連番変換
                    '2005/06/27 変換関数使用に変更
                    Dim intSEQ As Integer = clsUtil.科目連番変換(joMSUBJECT.SubjectCd, joMSUBJECT.SubjectSeqNo, joMSUBJECT.BaseFlg)

                    ' The local shares its name with the WK_KAMOKU type. Within this block the
                    ' name refers to the new row object.
                    Dim WK_KAMOKU As New WK_KAMOKU

                    '科目マスタ
                    Dim joSY_KAMOKU As SY_KAMOKU = DBGlobal.G_SY.L_SY_KAMOKU.FindData(joMSUBJECT.SubjectCd)

                    ' Pickup may return Nothing, in which case the row keeps no conformance code
                    ' or name.
                    Dim joJunkyo As JD_SYUUAN_JUNKYO = CL.L_JD_SYUUAN_JUNKYO.Pickup(N_NEN, joMSUBJECT.SubjectCd)
                    WK_KAMOKU.KMK = joMSUBJECT
                    WK_KAMOKU.KamokuNm = joMSUBJECT.SubjectNm
                    WK_KAMOKU.SubjectCd = joMSUBJECT.SubjectCd
                    WK_KAMOKU.SeqNo = joMSUBJECT.SubjectSeqNo

                    ' clsUtil.科目連番変換 folds code, sequence number and base flag into the sequence
                    ' key used by the lesson-count tables. This same conversion is repeated
                    ' wherever L_JD_JISUU is queried by subject.
                    WK_KAMOKU.HyojunJisuu = CL.L_JD_JISUU.GetTukiJisuu(N_NEN, intSEQ, 4, 3)

                    ' A standalone subject is always stored with BaseFlg 1, whatever its master
                    ' record holds. Sub-subjects below keep their own flag.
                    WK_KAMOKU.BaseFlg = 1
                    If joJunkyo Is Nothing = False Then
                        ' For a standalone subject the conformance name is looked up only when the
                        ' code is non-empty. For a sub-subject the test below is the base flag
                        ' instead.
                        If String.IsNullOrEmpty(joJunkyo.JunkyoCd) = False Then
                            '準拠に関する情報
                            Dim joSY_JUNKYO As SY_SYUUAN_JUNKYO = DBGlobal.G_SY.L_SY_SYUUAN_JUNKYO.FindData(joJunkyo.JunkyoCd)

                            WK_KAMOKU.Junkyo = joJunkyo.JunkyoCd
                            WK_KAMOKU.SeiNm = joSY_JUNKYO.JunkyoSeiNm
                        End If
                    End If

                    '科目の色情報を設定
                    If (joSY_KAMOKU Is Nothing = False) Then

                        ' Colours come from the subject master when it has a record. Otherwise the
                        ' row keeps whatever default colours WK_KAMOKU gives it.
                        WK_KAMOKU.BackColor = Color.FromArgb(joSY_KAMOKU.BACKCOLOR_R, joSY_KAMOKU.BACKCOLOR_G, joSY_KAMOKU.BACKCOLOR_B)
                        WK_KAMOKU.ForeColor = Color.FromArgb(joSY_KAMOKU.FORECOLOR_R, joSY_KAMOKU.FORECOLOR_G, joSY_KAMOKU.FORECOLOR_B)
                    End If

                    'ﾘｽﾄに追加
                    N_KAMOKU.Add(WK_KAMOKU)

                    '前項目ｺｰﾄﾞ一覧に追加
                    joSubjectCdList.Add(joMSUBJECT.SubjectCd)


                Else
                    ' Each sub-subject repeats the standalone path, so a parent with three
                    ' sub-subjects adds three rows.
                    For Each joSubKamoku As JD_MSUBJECT In joMSUBJECT.SubKamoku
                        '連番変換
                        '2005/06/27 変換関数使用に変更
                        Dim intSEQ As Integer = clsUtil.科目連番変換(joSubKamoku.SubjectCd, joSubKamoku.SubjectSeqNo, joSubKamoku.BaseFlg)

                        Dim WK_KAMOKU As New WK_KAMOKU

                        '科目マスタ
                        Dim joSY_KAMOKU As SY_KAMOKU = DBGlobal.G_SY.L_SY_KAMOKU.FindData(joSubKamoku.SubjectCd)

                        Dim joJunkyo As JD_SYUUAN_JUNKYO = CL.L_JD_SYUUAN_JUNKYO.Pickup(N_NEN, joSubKamoku.SubjectCd)
                        WK_KAMOKU.KMK = joSubKamoku
                        WK_KAMOKU.KamokuNm = joSubKamoku.SubjectNm
                        WK_KAMOKU.SubjectCd = joSubKamoku.SubjectCd
                        WK_KAMOKU.SeqNo = joSubKamoku.SubjectSeqNo

                        WK_KAMOKU.HyojunJisuu = CL.L_JD_JISUU.GetTukiJisuu(N_NEN, intSEQ, 4, 3)

                        ' The sub-subject keeps its own base flag, and only base sub-subjects
                        ' (flag 1) get the conformance name.
                        WK_KAMOKU.BaseFlg = joSubKamoku.BaseFlg
                        If joJunkyo Is Nothing = False Then
                            If WK_KAMOKU.BaseFlg = 1 Then
                                '準拠に関する情報
                                Dim joSY_JUNKYO As SY_SYUUAN_JUNKYO = DBGlobal.G_SY.L_SY_SYUUAN_JUNKYO.FindData(joJunkyo.JunkyoCd)

                                WK_KAMOKU.Junkyo = joJunkyo.JunkyoCd
                                WK_KAMOKU.SeiNm = joSY_JUNKYO.JunkyoSeiNm
                            End If
                        End If

                        '科目の色情報を設定
                        If (joSY_KAMOKU Is Nothing = False) Then

                            WK_KAMOKU.BackColor = Color.FromArgb(joSY_KAMOKU.BACKCOLOR_R, joSY_KAMOKU.BACKCOLOR_G, joSY_KAMOKU.BACKCOLOR_B)
                            WK_KAMOKU.ForeColor = Color.FromArgb(joSY_KAMOKU.FORECOLOR_R, joSY_KAMOKU.FORECOLOR_G, joSY_KAMOKU.FORECOLOR_B)
                        End If

                        'ﾘｽﾄに追加
                        N_KAMOKU.Add(WK_KAMOKU)

                        '前項目ｺｰﾄﾞ一覧に追加
                        joSubjectCdList.Add(joSubKamoku.SubjectCd)


                    Next

                End If
            Next

        End If


        ' Stacks the rows top to bottom from Y = 0. The event row takes N_行事予定高さ and every other
        ' row takes N_科目高さ. For example, with heights 60 and 40, an event row plus two subjects
        ' gets Y = 0, 60 and 100, and the grid is 140 high.
        Dim Y As Integer = 0
        'データの生成 2009/06/05
        For Each KMK As WK_KAMOKU In N_KAMOKU
            If KMK.SeqNo = 0 Then
                KMK.Box = New Rectangle(0, Y, C_科目幅, N_行事予定高さ)
                Y += N_行事予定高さ
            Else
                KMK.Box = New Rectangle(0, Y, C_科目幅, N_科目高さ)
                Y += N_科目高さ
            End If

        Next
    End Sub

    '***************************************************************************
    '機能：時数情報生成
    '
    '   引数：なし
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetJisuuInfo()
        ' For each subject row, rebuilds JISU as a left-to-right strip of lesson slots: one slot
        ' per monthly lesson, one filler slot for a month without lessons, then 100 overflow
        ' slots. Each slot gets a term number.
        For Each KAMOKU As WK_KAMOKU In Me

            If KAMOKU.SeqNo = 0 Then

                '行事予定科目の場合時数等は無し

            Else
                'データの生成
                Dim seq As Integer = clsUtil.科目連番変換(KAMOKU.SubjectCd, KAMOKU.SeqNo, KAMOKU.BaseFlg)
                ' The lesson-count record for this grade and converted sequence number supplies
                ' the per-month counts below.
                Dim JISUU As JD_JISUU = _CL.L_JD_JISUU.FindData(N_NEN, seq)

                Dim X As Integer = 0
                Dim C As Integer
                ' JISU and TotalJisuu are reset so repeated calls rebuild rather than append.
                KAMOKU.JISU.Clear()

                KAMOKU.TotalJisuu = 0

                Dim TJ As Integer
                Dim W As Integer

                '合計時数計算 2005/08/18
                For Each intMonth As Integer In N_MONTH.Keys

                    Dim TKI As Integer
                    Dim D As WK_MONTH

                    D = N_MONTH(intMonth)

                    ' TKI is the lesson count for this month. It is added to TotalJisuu even for
                    ' months whose DAYS is 0, which add no slots.
                    TKI = CInt(JISUU.GetTukiJisuu(intMonth))


                    W = D.W

                    KAMOKU.TotalJisuu += TKI

                    ' A month with DAYS 0 adds no slot and does not advance X, so it takes no
                    ' horizontal space in the strip.
                    If D.DAYS <> 0 Then
                        If TKI <> 0 Then
                            '授業がある月

                            C = CInt(Math.Floor(W / TKI))
                            ' The month width W is split into TKI slots whose widths differ by at
                            ' most one. For example, W = 100 and TKI = 7 give C = 14 and remainder
                            ' TJ = 2, so the widths are 15, 15, 14, 14, 14, 14, 14, which sum to
                            ' exactly 100.
                            TJ = W - C * TKI

                            For j As Integer = 1 To TKI
                                '新しい時数クラスを生成
                                Dim JIS As New WK_JISUU
                                ' The first TJ slots each absorb one pixel of the remainder, so
                                ' slot edges stay aligned with the month column edges.
                                If TJ > 0 Then
                                    JIS.Width = C + 1
                                    TJ -= 1
                                Else
                                    JIS.Width = C
                                End If

                                '属性情報をセット
                                JIS.MONTH = intMonth

                                JIS.X = X

                                '科目時数ﾘｽﾄにセット
                                KAMOKU.JISU.Add(JIS)

                                '次のX座標をセット
                                X += JIS.Width

                            Next

                        Else
                            '授業の無い月

                            Dim JIS As New WK_JISUU
                            JIS.MONTH = intMonth
                            ' A month without lessons gets one slot covering the whole month
                            ' width, marked JisuuUmu False, so X stays in step with the month
                            ' header.
                            JIS.Width = W
                            JIS.JisuuUmu = False
                            JIS.X = X

                            '科目時数ﾘｽﾄにセット
                            KAMOKU.JISU.Add(JIS)

                            '次のX座標をセット
                            X += W

                        End If

                    End If

                Next


                ' The term count is 3 when the first period record's Gakisei is 1, and 2
                ' otherwise.
                Dim GAKISEI As Integer = 0


                '授業時数がオーバーフローする可能性を考慮
                'とりあえず100回繰り返してみる
                Const 加算回数 As Integer = 100


                '学期制度をTC_COMPからTC_PERIODへ変更
                If _TCN.L_TC_PERIOD.LIST(0).Gakisei = 1 Then
                    GAKISEI = 3
                Else
                    GAKISEI = 2
                End If

                '時数オブジェクトの作成を追加

                Dim dicKamokuJisuu As New Dictionary(Of Integer, Decimal)
                ' Holds the remaining lesson count per term, keyed 1..GAKISEI. Each slot assigned
                ' below takes one from its term.
                For intFor As Integer = 1 To GAKISEI
                    dicKamokuJisuu.Add(intFor, _CL.L_JD_JISUU.GetGakiJisuu(N_NEN, KAMOKU.KMK, intFor))
                Next


                ' Every slot in JISU takes one count from its term, including filler slots. Slots
                ' in a month that maps to no term are left without a term.
                For Each JIS As WK_JISUU In KAMOKU.JISU
                    '該当する単元配当を検索する為の月
                    Dim joGakiList As List(Of SY_GAKI) = _TCN.GetGaki(_TCN.TC, JIS.MONTH)
                    If joGakiList.Count > 0 Then
                        If joGakiList.Count = 1 Then
                            JIS.GAKI = joGakiList(0).Gaki

                            ' With a single term the count is decremented with no check, so it can
                            ' fall below zero.
                            dicKamokuJisuu(joGakiList(0).Gaki) -= 1
                        Else
                            '複数学期にまたがっている場合
                            '最初に該当する時数が有る学期番号で作成する
                            '2009/03/18
                            Dim flag As Boolean = False

                            ' For a month spanning several terms, the first term that still has
                            ' lessons left wins. For example, if the month covers terms 1 and 2
                            ' with 0 and 5 left, the slot gets term 2 and term 2 drops to 4.
                            For i As Integer = 0 To joGakiList.Count - 1
                                If dicKamokuJisuu(joGakiList(i).Gaki) > 0 Then
                                    JIS.GAKI = joGakiList(i).Gaki
                                    dicKamokuJisuu(joGakiList(i).Gaki) -= 1
                                    flag = True
                                    Exit For
                                End If
                            Next

                            If flag Then
                            Else
                                '時数があるのに設定出来なかった場合
                                '最後の学期時数から減らす 2009/03/18
                                JIS.GAKI = joGakiList(joGakiList.Count - 1).Gaki
                                dicKamokuJisuu(joGakiList(joGakiList.Count - 1).Gaki) -= 1

                            End If

                        End If

                    End If

                Next

                '次の年次の開始座標の為にインクリメント
                'とりあえずオーバーフロー用幅単位で時数を増やす
                'とりあえず100回繰り返してみる
                For RP As Integer = 1 To 加算回数

                    ' Adds 100 overflow slots after the real ones, each N_OVERFLOW wide, dated
                    ' month 3 and assigned to the last term. CreateTangenImage widens its bitmap
                    ' by exactly N_OVERFLOW * 100 to hold them.
                    Dim JS As New WK_JISUU

                    '属性をセット
                    JS.MONTH = 3

                    JS.GAKI = GAKISEI

                    '幅をセット
                    JS.Width = N_OVERFLOW

                    '時数あり
                    JS.JisuuUmu = True

                    'オーバーフローあり
                    JS.OverFlow = True

                    '座標をセット
                    JS.X = X
                    'ＬＩＳＴにセット
                    KAMOKU.JISU.Add(JS)

                    'X座標をインクリメント
                    X += N_OVERFLOW
                Next


            End If

        Next

    End Sub

    '***************************************************************************
    '機能：科目一覧印刷用ビットマップ作成
    '
    '   引数：なし
    '
    '   戻値：作成した画像の高さ
    '
    '   備考：行事予定部分も含める
    '***************************************************************************
    Public Function CreateKamokuImage() As Integer


        '作成済みの画像を開放(オブジェクトのdispose)
        If P_IMAGE1 Is Nothing = False Then
            ' Disposing and then forcing collection releases the previous bitmap's memory before a
            ' new one of possibly similar size is allocated.
            P_IMAGE1.Dispose()
            P_IMAGE1 = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
        End If

        ' N counts event rows and G counts subject rows in this list. The bitmap height is N *
        ' N_行事予定高さ + G * N_科目高さ, matching the stacking done in SetKamokuInfo; for example, 1 event
        ' row and 4 subjects at 60 and 40 give 220.
        Dim N As Integer = 0
        Dim G As Integer = 0

        For Each K As WK_KAMOKU In Me
            If K.SeqNo = 0 Then
                N += 1
            Else
                G += 1
            End If
        Next

        P_IMAGE1 = New Bitmap(C_科目幅, N * N_行事予定高さ + G * N_科目高さ)

        Using _Gra As Graphics = Graphics.FromImage(P_IMAGE1)

            ' Each row draws itself into its own Box, so the boxes from SetKamokuInfo must already
            ' be set.
            For Each KMK As WK_KAMOKU In N_KAMOKU

                KMK.DrawKamoku(_Gra)

            Next

        End Using

        ' The returned height is the same value CreateTangenImage later reads from P_IMAGE1.
        Return P_IMAGE1.Height

    End Function

    '***************************************************************************
    '機能：単元情報設定
    '
    '   引数：(I/ )TCNobj   : TCNｵﾌﾞｼﾞｪｸﾄ
    '　　　：(IN)blnCreate   : 選択された科目の単元情報オブジェクトを作成する場合 true
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetTangenInfo(ByVal TCN As TCN, ByVal blnCreate As Boolean)
        ' The event row is skipped. Each subject row's unit objects are rebuilt by
        ' KMK.SetTangenInfo whether or not blnCreate is set; blnCreate only controls whether units
        ' are first loaded from the textbook unit master.
        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
            Else

                '選択された科目に関する教科書単元マスター情報ﾘｽﾄを取得
                Dim LST_DATA As List(Of TC_KYOUKASHO_TANGEN) = TCN.L_TC_KYOUKASHO_TANGEN.FindList(N_NEN, -1, KMK.SubjectCd)
                Dim WK_DATA As WK_TANGEN

                If blnCreate = True Then
                    '指定された科目の単元情報オブジェクトを作成する場合

                    Dim lngSeqNo As Integer = clsUtil.科目連番変換(KMK.SubjectCd, KMK.SeqNo, KMK.BaseFlg)

                    ' Units are matched by grade and by the converted sequence number, not by
                    ' SubjectCd alone. This lets sub-subjects that share a code get different
                    ' units.
                    For Each DATA As TC_KYOUKASHO_TANGEN In TCN.L_TC_KYOUKASHO_TANGEN

                        '2005/04/14
                        If DATA.Nen = N_NEN AndAlso _
                            DATA.SubjectSeqNo = lngSeqNo Then

                            WK_DATA = New WK_TANGEN
                            WK_DATA.KMK = KMK
                            WK_DATA.KYO = DATA
                            WK_DATA.TangenNm = DATA.TangenNm
                            WK_DATA.Jisuu = DATA.Jisuu
                            WK_DATA.Jisaku = DATA.JisakuFlg
                            ' A nonzero BunkatuNo marks the unit as a split part.
                            If DATA.BunkatuNo = 0 Then
                                WK_DATA.BunkatuFlag = False
                            Else
                                WK_DATA.BunkatuFlag = True
                            End If

                            ' Units flagged as deleted go to REMOVED, so they are kept apart from
                            ' the active TANGEN list but still get their ids filled below.
                            If DATA.SakujoFlg = 1 Then
                                KMK.REMOVED.Add(WK_DATA)
                            Else
                                KMK.TANGEN.Add(WK_DATA)
                            End If
                        End If
                    Next

                    '分割元単元の設定と、育てたい資質、内容項目の設定

                    '育てたい資質の設定
                    '単元　＝＞　観点　＝＞　育てたい資質
                    '単元　＝＞　内容項目　＝＞　育てたい資質

                    '追加された単元
                    For Each T As WK_TANGEN In KMK.TANGEN
                        If T.BunkatuFlag Then
                            ' The split source is looked up in the same subject. If none is found
                            ' the unit is downgraded to an unsplit unit, so later code can rely on
                            ' BunkatuMoto being set whenever BunkatuFlag is True.
                            T.BunkatuMoto = KMK.Find(T)
                            If T.BunkatuMoto Is Nothing Then
                                T.BunkatuFlag = False
                            End If
                        End If

                        '観点と育てたい資質
                        Dim Bunrii As List(Of Integer) = TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.GetBunruiId(T.KYO.KyoukashoTangenCd, T.KYO.BunkatuNo)

                        '内容項目と育てたい資質
                        Dim Dotoku As List(Of Integer) = TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.GetDotokuiId(T.KYO.KyoukashoTangenCd, T.KYO.BunkatuNo)

                        'リストに追加
                        T.Bunrii.AddRange(Bunrii.ToArray)
                        ' Viewpoint ids and content-item ids are appended, not replaced, onto
                        ' whatever lists the unit already holds.
                        T.Dotoku.AddRange(Dotoku.ToArray)

                    Next

                    '削除された単元
                    For Each T As WK_TANGEN In KMK.REMOVED

                        '観点と育てたい資質
                        Dim Bunrii As List(Of Integer) = TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.GetBunruiId(T.KYO.KyoukashoTangenCd, T.KYO.BunkatuNo)

                        '内容項目と育てたい資質
                        Dim Dotoku As List(Of Integer) = TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.GetDotokuiId(T.KYO.KyoukashoTangenCd, T.KYO.BunkatuNo)

                        'リストに追加
                        T.Bunrii.AddRange(Bunrii.ToArray)
                        ' Deleted units get the same id lists, so they keep their links if they
                        ' are restored.
                        T.Dotoku.AddRange(Dotoku.ToArray)
                    Next

                End If

                '指定された科目についてリスト内容から単元オブジェクトを生成
                KMK.SetTangenInfo()

            End If

        Next
    End Sub

    '***************************************************************************
    '機能：予定情報設定
    '
    '   引数：(I/ )TCNobj   : TCNｵﾌﾞｼﾞｪｸﾄ
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetYoteiInfo(ByVal TCN As TCN)

        ' Builds event data only for the event row and returns after it, so any later rows are
        ' never examined. C_MARGIN is the left and right padding, in pixels, taken off the month
        ' width before text wrapping.
        Const C_MARGIN As Integer = 16

        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then

                ' YOTEI is replaced, so a second call discards earlier entries.
                KMK.YOTEI = New Dictionary(Of Integer, WK_YOTEI)

                Dim 日数, M As Integer
                Dim DT As Date
                Dim Y年度 As Integer
                For Each M In N_MONTH.Keys

                    '年度取得
                    Y年度 = clsGlobal.G_Nendo

                    ' Months 1 to 3 belong to the calendar year after the school year's starting
                    ' year. With school year Y, April is read in Y and February in Y + 1, which
                    ' also makes DaysInMonth give the right leap-year February.
                    If M <= 3 Then
                        Y年度 += 1
                    End If

                    '日数取得
                    日数 = Date.DaysInMonth(Y年度, M)
                    '1日から最終日まで
                    For i As Integer = 1 To 日数
                        DT = New Date(Y年度, M, i)
                        '予定情報検索
                        Dim LST_YOTEI As LIST_TC_ZENKO_YOTEI = TCN.TC.L_TC_YOTEI.FIndZenko(DT)

                        ' A WK_YOTEI is created for every month in N_MONTH, even one without
                        ' events. GetMaxLines and GetDataCount rely on this when they look up a
                        ' month with Item.
                        If KMK.YOTEI.ContainsKey(M) = False Then
                            Dim YOTEI As New WK_YOTEI
                            YOTEI.MONTH = M
                            KMK.YOTEI.Add(M, YOTEI)
                        End If
                        Dim YOTEIobject As WK_YOTEI = KMK.YOTEI.Item(M)

                        If LST_YOTEI.Count > 0 Then
                            If LST_YOTEI.HaveYotei(N_NEN) Then

                                '自前予定の場合の処理

                                Dim TY As TC_YOTEI = LST_YOTEI.連結(N_NEN)

                                Dim Y_RECORD As New WK_YOTEI_ITEM
                                Y_RECORD.Date = TY.datDate
                                Y_RECORD.Yotei = DT.Day.ToString.PadLeft(2) & "日　" & TY.Yotei
                                Y_RECORD.KyujitsuFlg = TY.KyujitsuFlg
                                YOTEIobject.Add(Y_RECORD)

                            End If
                        End If
                    Next
                Next

                'DS_MONTHに登録された月について行事予定オブジェクトの生成
                For Each M In N_MONTH.Keys
                    ' Skips months that have no WK_YOTEI entry.
                    If KMK.YOTEI.ContainsKey(M) = False Then
                        '該当月に行事予定が無い場合スキップ
                        Continue For
                    End If

                    Dim MONTH As WK_MONTH = N_MONTH.Item(M)

                    ' Months whose DAYS is 0 get no box and no wrapped lines.
                    If MONTH.DAYS <> 0 Then
                        'データを抽出する場合(該当年度である)

                        '月情報
                        Dim YOTEI As WK_YOTEI = KMK.YOTEI.Item(M)

                        '行事予定の座標を設定
                        YOTEI.Box = New Rectangle(MONTH.X, 0, MONTH.W, N_行事予定高さ)


                        ' The temporary bitmap exists only to obtain a Graphics object for
                        ' measuring text; it is disposed at once.
                        Using B As New Bitmap(YOTEI.Box.Width, YOTEI.Box.Height)
                            Using G As Graphics = Graphics.FromImage(B)
                                Dim S As SizeF = G.MeasureString("あ", N_KAMOKUF)

                                ' The line height is one full-width character's measured height
                                ' rounded up, so wrapped lines never overlap.
                                YOTEI.StringHeight = CInt(Math.Ceiling(S.Height))

                                Dim KC As WK_YOTEI = KMK.YOTEI.Item(M)

                                KC.YoteiList = New List(Of Object())
                                For Each VAL As WK_YOTEI_ITEM In KC
                                    ' Each event is wrapped to the month width less both margins.
                                    ' For example, a 200-pixel month wraps at 168 pixels.
                                    Dim X As List(Of String) = NenkanSidoUtility.GetLines(G, N_KAMOKUF, VAL.Yotei, YOTEI.Box.Width - C_MARGIN * 2)
                                    For j As Integer = 0 To X.Count - 1
                                        If VAL.KyujitsuFlg = 1 Then
                                            '休日
                                            KC.YoteiList.Add(New Object() {1, X(j)})
                                        Else
                                            ' Each wrapped line is stored as a pair: a flag (1 for
                                            ' a holiday event, 0 otherwise) and the text, so the
                                            ' renderer can colour holiday lines separately.
                                            KC.YoteiList.Add(New Object() {0, X(j)})
                                        End If
                                    Next

                                Next

                            End Using
                        End Using
                    Else
                        'データを抽出しない場合
                        '該当年度でない


                    End If
                Next

                ' Leaves after the first event row, so at most one row gets event data.
                Return

            Else

            End If
        Next

    End Sub

    '***************************************************************************
    '機能：単元一覧印刷用ビットマップ作成
    '
    '   引数：なし
    '
    '   戻値：なし
    '
    '   備考：行事予定部分も含める
    '***************************************************************************
    Public Sub CreateTangenImage()

        '作成済みの画像を開放(オブジェクトのdispose)
        If P_IMAGE2 Is Nothing = False Then
            ' Same release sequence as CreateKamokuImage before allocating the replacement.
            P_IMAGE2.Dispose()
            P_IMAGE2 = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
        End If

        '幅 = 月単元名称一覧の幅 + オーバーリフ幅100月分
        P_IMAGE2 = New Bitmap(N_MONTH.P_IMAGE.Width + N_OVERFLOW * 100, P_IMAGE1.Height)

        ' The bitmap is as wide as the month header image plus room for the 100 overflow slots,
        ' and as high as P_IMAGE1. It is filled white first so areas no row draws on stay blank.
        Using _Gra As Graphics = Graphics.FromImage(P_IMAGE2)
            '白で塗りつぶす
            _Gra.FillRectangle(Brushes.White, New Rectangle(0, 0, P_IMAGE2.Width, P_IMAGE1.Height))

            For Each KMK As WK_KAMOKU In Me
                If KMK.SeqNo = 0 Then
                    '行事予定
                    KMK.DrawGyojiYotei(_Gra)
                Else
                    KMK.DrawTangen(_Gra)
                End If
            Next
        End Using

    End Sub

    '***************************************************************************
    '機能：単元一覧印刷用ビットマップへの書き込み
    '
    '   引数：なし
    '
    '   戻値：なし
    '
    '   備考：行事予定部分は書き込まない
    '***************************************************************************
    Public Sub DrawTangen()

        ' Redraws units onto the existing P_IMAGE2, so CreateTangenImage must already have created
        ' it. The event row's drawing is left untouched.
        Using _Gra As Graphics = Graphics.FromImage(P_IMAGE2)

            DrawTangen(_Gra)

        End Using

    End Sub

    '***************************************************************************
    '機能：単元一覧印刷用ビットマップへの書き込み
    '
    '   引数：(IN)g GDI+のGraphicsオブジェクト
    '
    '   戻値：なし
    '
    '   備考：行事予定部分は書き込まない
    '***************************************************************************
    Public Sub DrawTangen(ByVal g As Graphics)

        ' Draws only subject rows, for callers that supply their own Graphics.
        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
                '行事予定
            Else
                'DRAW
                KMK.DrawTangen(g)
            End If
        Next

    End Sub

    '***************************************************************************
    '機能：科目枠(上枠)の書き込み
    '
    '   引数：(IN)g GDI+のGraphicsオブジェクト
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub DrawKamokuLine(g As Graphics)

        '科目枠(上枠)の書き込みに変更 2005/06/10

        Dim i As Integer

        ' The first pass draws a white line across the full bitmap width at each row's bottom
        ' edge, erasing any earlier separator before the shorter coloured one is drawn.
        For i = 0 To Me.Count - 1
            Dim KMK As WK_KAMOKU = Me(i)

            g.DrawLine(Pens.White, 0, KMK.Box.Bottom - 1, P_IMAGE2.Width, KMK.Box.Bottom - 1)

        Next

        Dim X As Integer
        Dim penLine As New Pen(C_線色)

        For i = 0 To Me.Count - 1
            Dim KMK As WK_KAMOKU = Me(i)
            X = 0
            ' The event row's separator spans at least the month header width. A subject row's
            ' separator reaches its own last drawn unit.
            If KMK.SeqNo = 0 Then
                X = N_MONTH.P_IMAGE.Width
            Else
                X = KMK.RightPosition(True)
            End If

            ' Each separator extends to the further right edge of this row and the next. For
            ' example, if row 2 ends at 800 and row 3 at 950, the line under row 2 runs to 949,
            ' covering the top edge of row 3's boxes.
            If i <> Me.Count - 1 Then
                Dim _kamoku As WK_KAMOKU = Me(i + 1)

                If _kamoku.RightPosition(True) > X Then
                    X = _kamoku.RightPosition(True)
                End If
            End If

            ' The separator never stops short of the month header width.
            If X < N_MONTH.P_IMAGE.Width Then
                X = N_MONTH.P_IMAGE.Width
            End If

            g.DrawLine(penLine, 0, KMK.Box.Bottom - 1, X - 1, KMK.Box.Bottom - 1)
        Next
        ' The pen was created by this method, so it is disposed here; the white pen is a shared
        ' system pen and is not disposed.
        penLine.Dispose()

    End Sub

    '***************************************************************************
    '機能：横方向の消費幅を計算
    '
    '   引数：なし
    '
    '   戻値：横方向の消費幅
    '
    '   備考：スクロールバーの値を計算する時に使います
    '***************************************************************************
    Public Function RightPosition() As Integer

        ' Returns the widest row's content width plus the mark size and 8 pixels of padding. It is
        ' never less than the month header width plus that same padding, so a grid with no units
        ' still scrolls to the header's end.
        Dim W As Integer
        Dim MAX As Integer = N_MONTH.P_IMAGE.Width + C_マークサイズ + 8

        For Each KMK As WK_KAMOKU In Me
            W = KMK.RightPosition(False) + C_マークサイズ + 8

            If W > MAX Then MAX = W
        Next

        Return MAX

    End Function

    '***************************************************************************
    '機能：データ保存
    '
    '   引数：(I/O)TCN  : TCN職員ｵﾌﾞｼﾞｪｸﾄ
    '　　　：(I/ )CL   : 資料ｵﾌﾞｼﾞｪｸﾄ
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SaveData(TCN As TCN, CL As CL)
        ' The event row is never saved; each subject row saves its own units through TCN and CL.
        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo <> 0 Then
                KMK.SaveData(TCN, CL)
            End If
        Next
    End Sub

    '***************************************************************************
    '機能：科目目内の単元追加ﾎﾞﾀﾝの位置に位置を開始位置座標が含まれているかを返す
    '
    '   引数：(IN)p  : マウスの座標
    '
    '   戻値：含む場合 その科目
    '
    '   備考：
    '***************************************************************************
    Public Function CheckTangenAddButton(ByVal p As Point, HS As HScrollBar, VS As VScrollBar) As WK_KAMOKU
        ' Returns the first row whose add-unit button contains the mouse point, or Nothing if none
        ' does.
        For Each KMK As WK_KAMOKU In Me
            If KMK.TangenAddButton Is Nothing Then
            Else
                Dim R As Rectangle
                ' The button box is in grid content coordinates. Adding the subject column width
                ' and month header height and subtracting the scroll values converts it to control
                ' coordinates. For example, left 50, C_科目幅 120 and a horizontal scroll of 30 give
                ' 140.
                R = New Rectangle(KMK.TangenAddButton.Box.Left + C_科目幅 - HS.Value, KMK.TangenAddButton.Box.Top + C_月高さ - VS.Value, KMK.TangenAddButton.Box.Width, KMK.TangenAddButton.Box.Height)
                If R.Contains(p) = True Then
                    Return KMK
                End If
            End If
        Next

        Return Nothing
    End Function

    '***************************************************************************
    '機能：全ての単元の中に指定された観点を持つ単元があるかを判定する
    '
    '   引数：(IN)intId : 観点AUTO№
    '
    '   戻値：観点を持つ場合true
    '
    '   備考：
    '***************************************************************************
    Public Function HaveBunrui(ByVal intId As Integer) As Boolean
        ' Stops at the first row that reports the viewpoint.
        For Each kamoku As WK_KAMOKU In Me
            If kamoku.HaveBunrui(intId) Then Return True
        Next

        Return False
    End Function


    '***************************************************************************
    '機能：観点選択を全ての単元について解除する
    '
    '   引数：(IN)intId : 観点AUTO№
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub UnsetBunrui(ByVal intId As Integer)

        ' Every row, including the event row, is asked to clear the viewpoint.
        For Each kamoku As WK_KAMOKU In Me
            kamoku.UnsetBunrui(intId)
        Next

    End Sub

    '***************************************************************************
    '機能：選択状態情報のリセット
    '
    '   引数：なし
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub ResetSelectedInfo()

        ' Clears both selection flags on every active unit; units in REMOVED keep theirs.
        For Each kamoku As WK_KAMOKU In Me
            For Each tangen As WK_TANGEN In kamoku.TANGEN
                tangen.Selected = False
                tangen.Current = False
            Next
        Next

    End Sub


    '***************************************************************************
    '機能：指定された月の単元の授業時数の合計を取得する
    '
    '   引数：CL    : CL
    '　　　：intMonth : 月
    '
    '   戻値：授業時数
    '
    '   備考：
    '***************************************************************************
    Public Function TotalJisuu(ByVal CL As CL, ByVal intMonth As Integer) As Decimal()

        ' Returns [unit lesson total, standard lesson total] for the month across all subject
        ' rows. For example, units with 3 and 4 lessons against standards of 4 and 4 give {7, 8}.
        Dim T As Decimal = 0
        Dim TJ As Decimal = 0

        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
            Else
                '実時数
                Dim seq As Integer = clsUtil.科目連番変換(KMK.SubjectCd, KMK.SeqNo, KMK.BaseFlg)
                T += KMK.TangenJisuu(intMonth)
                TJ += CL.L_JD_JISUU.GetTukiJisuu(N_NEN, seq, intMonth)
            End If
        Next

        Dim RES(1) As Decimal
        RES(0) = T
        RES(1) = TJ
        Return RES

    End Function

    '***************************************************************************
    '機能：単元の授業時数がオーバーフローしているかを返す
    '
    '   引数：なし
    '
    '   戻値：オーバーフローしている場合True
    '
    '   備考：
    '***************************************************************************
    Public Function HaveOverFlow() As Boolean
        ' True as soon as any subject row reports overflow. The event row is ignored.
        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
            Else
                If KMK.HaveOverFlow = True Then
                    '単元の授業時数がオーバーフロー
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    '***************************************************************************
    '機能：印刷時のＸ座標を捜す(月別単元配当表)
    '
    '   引数：(IN)blnDotoku : 道徳の場合 true
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetPrintPosition(blnDotoku As Boolean)

        '各列幅の計算
        Dim ColW As Single = ReportUnility.CalculateColWidth(Me, blnDotoku)

        'X=月縦月幅
        Dim X As Single = P_月縦月幅

        ' Every row, event or subject, gets the same width ColW, laid left to right from the month
        ' column width. PrintX2 is where the rows end, and two total columns of P_月別単元配当表合計幅
        ' follow. For example, a month width of 30, ColW 100 and three rows give PrintX2 = 330.
        PrintX1 = X

        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
                KMK.PrintW = ColW
            Else
                KMK.PrintW = ColW
            End If


            KMK.PrintX = X
            X += KMK.PrintW
        Next

        PrintX2 = X

        PrintX3 = PrintX2 + P_月別単元配当表合計幅

        PrintX4 = PrintX3 + P_月別単元配当表合計幅

    End Sub

    '***************************************************************************
    '機能：印刷(月別単元配当表)
    '
    '   引数：(IN)l     : コントロールcollection
    '       ：(IN)blnDotoku  : 道徳の場合True
    '       ：(IN)sngY  : Y座標
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub Print(l As ControlCollection, blnDotoku As Boolean, sngY As Single)

        ' Builds the two-line header of the monthly unit report at sngY. The event row gets one
        ' cell spanning both lines, while each subject row gets its name above and sub-headings
        ' below.
        Dim t2 As GrapeCity.ActiveReports.SectionReportModel.TextBox

        '科目名印刷
        For Each KMK As WK_KAMOKU In Me
            'サイズ指定(上段及び下段)

            Dim H As Single = 0.0
            Dim W As Single = 0.0

            If KMK.SeqNo = 0 Then
                H = P_月縦科目高さ * 2
                W = P_DotokuWidth + P_TangenWidth + P_JisuuWidth
            Else
                H = P_月縦科目高さ
                W = P_DotokuWidth + P_TangenWidth + P_JisuuWidth
            End If

            '上段
            t2 = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, KMK.PrintX, sngY, W, H)

            t2.Alignment = TextAlignment.Center
            t2.VerticalAlignment = VerticalTextAlignment.Middle
            t2.Value = KMK.KamokuNm
            t2.BackColor = P_月など背景色
            t2.ShrinkToFit = True

            If KMK.SeqNo <> 0 Then

                'サイズ指定(上段及び下段)

                Dim t3 As GrapeCity.ActiveReports.SectionReportModel.TextBox() = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, blnDotoku, KMK.PrintX, sngY + P_月縦科目高さ, P_月縦科目高さ)
                Dim X1 As Single = KMK.PrintX

                '2行目
                If blnDotoku Then
                    '道徳の場合

                    '◆
                    t3(0).Text = "◆"
                    t3(0).ShrinkToFit = True
                    t3(0).Alignment = TextAlignment.Center
                    t3(0).BackColor = P_月など背景色

                    ' The mark cell and its dotted divider exist only when blnDotoku is True, so
                    ' in the other layout the unit heading starts at the column's left edge.
                    X1 += P_DotokuWidth

                    ReportUnility.CreateLine(l, X1, sngY + P_月縦科目高さ, X1, sngY + P_月縦科目高さ * 2, LineStyle.Dot)

                End If

                '単元
                t3(1).Text = "単元"
                t3(1).ShrinkToFit = True
                t3(1).Alignment = TextAlignment.Center
                t3(1).BackColor = P_月など背景色

                X1 += P_TangenWidth
                ReportUnility.CreateLine(l, X1, sngY + P_月縦科目高さ, X1, sngY + P_月縦科目高さ * 2, LineStyle.Dot)

                '時
                t3(2).Text = "時"
                t3(2).ShrinkToFit = True
                t3(2).Alignment = TextAlignment.Center
                t3(2).BackColor = P_月など背景色
            End If

        Next

        'タイトル印刷(行共通を1セルでマージ)

        Dim CELL2 As GrapeCity.ActiveReports.SectionReportModel.TextBox = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, PrintX2, sngY, P_月別単元配当表合計幅 * 2, P_月縦科目高さ)
        ' The merged top cell over both total columns is left empty; the two labels below name the
        ' columns.
        CELL2.Font = P_月別単元配当表フォント

        CELL2.Alignment = TextAlignment.Center
        CELL2.VerticalAlignment = VerticalTextAlignment.Middle
        CELL2.Value = String.Empty
        CELL2.BackColor = P_月など背景色

        '下段(時数)
        Dim CELL0 As GrapeCity.ActiveReports.SectionReportModel.TextBox = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, PrintX2, sngY + P_月縦科目高さ, P_月別単元配当表合計幅, P_月縦科目高さ)
        CELL0.Font = P_月別単元配当表フォント

        CELL0.Alignment = TextAlignment.Center
        CELL0.VerticalAlignment = VerticalTextAlignment.Middle
        CELL0.Value = "時数"
        CELL0.BackColor = P_月など背景色

        '下段(標準時数)
        Dim CELL1 As GrapeCity.ActiveReports.SectionReportModel.TextBox = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, PrintX3, sngY + P_月縦科目高さ, P_月別単元配当表合計幅, P_月縦科目高さ)
        CELL1.Font = P_月別単元配当表フォント

        CELL1.Alignment = TextAlignment.Center
        CELL1.VerticalAlignment = VerticalTextAlignment.Middle
        CELL1.Value = "標準時数"
        CELL1.BackColor = P_月など背景色

        '上枠
        ReportUnility.CreateLine(l, 0, sngY, PrintX4, sngY, LineStyle.Solid)
        '科目と科目の間

        If Me(0).SeqNo = 0 Then
            '２種目
            If Me.Count > 1 Then
                ReportUnility.CreateLine(l, Me(1).PrintX, sngY + P_月縦科目高さ, PrintX4, sngY + P_月縦科目高さ, LineStyle.Solid)
            Else
                ReportUnility.CreateLine(l, PrintX2, sngY + P_月縦科目高さ, PrintX4, sngY + P_月縦科目高さ, LineStyle.Solid)
            End If
        Else
            ReportUnility.CreateLine(l, PrintX1, sngY + P_月縦科目高さ, PrintX4, sngY + P_月縦科目高さ, LineStyle.Solid)
        End If


        '下枠
        ReportUnility.CreateLine(l, 0, sngY + P_月縦科目高さ * 2, PrintX4, sngY + P_月縦科目高さ * 2, LineStyle.Solid)

    End Sub

    '***************************************************************************
    '機能：印刷時のＸ座標を捜す(道徳内容項目別)
    '
    '   引数：なし
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub SetPrintPosition()

        '開始位置は固定
        '時数も固定
        PrintX1 = P_道徳内容項目別項目幅

        ' Columns have the fixed widths of the content-item report. A row with SubjectCd 11 leaves
        ' an extra P_２重線間隔 gap after its column. The two trailing columns are placed after PrintX2
        ' with the same gap between them.
        Dim X As Single = PrintX1

        For Each KMK As WK_KAMOKU In Me
            KMK.PrintX = X
            KMK.PrintW = P_道徳内容項目別科目幅

            X += P_道徳内容項目別科目幅

            '道徳科目の場合さらに幅を開ける
            If KMK.SubjectCd = 11 Then
                X += P_２重線間隔
            End If

        Next

        PrintX2 = X

        PrintX3 = PrintX2 + P_道徳内容項目別科目幅 + P_２重線間隔

        PrintX4 = PrintX3 + P_道徳内容項目別科目幅

    End Sub

    '***************************************************************************
    '機能：印刷(道徳内容項目別)
    '
    '   引数：(IN)l     : コントロールcollection
    '       ：(IN)CL    : CLオブジェクト
    '       ：(IN)sngY  : Y座標
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub Print(l As ControlCollection, CL As CL, sngY As Single)

        '科目枠(上枠)　セルC0～セルC2
        Dim Y0 As Single = sngY

        '科目枠(下枠)　セルC0～セルC2
        Dim Y1 As Single = sngY + P_道徳内容項目別科目高さ

        '準拠枠(下枠)　セルC0～セルC2
        Dim Y2 As Single = Y1 + P_道徳内容項目別準拠高さ * 2


        '科目名印刷
        For Each KMK As WK_KAMOKU In Me
            'サイズ指定(上段及び下段)
            Dim 高さ As Single = P_道徳内容項目別科目高さ

            ' A row with no conformance code, or with code "99", has no second band, so its name
            ' cell is stretched down over the conformance band.
            If String.IsNullOrEmpty(KMK.Junkyo) OrElse KMK.Junkyo = "99" Then
                高さ = 高さ + P_道徳内容項目別準拠高さ * 2
            End If

            '上段
            Dim CELL0 As GrapeCity.ActiveReports.SectionReportModel.TextBox = ReportUnility.CreateTextBox(l, P_道徳内容項目別フォント, KMK.PrintX, Y0, KMK.PrintW, 高さ)

            CELL0.Text = KMK.KamokuNm

            CELL0.Alignment = TextAlignment.Center
            CELL0.VerticalAlignment = VerticalTextAlignment.Middle
            CELL0.ShrinkToFit = True
            CELL0.BackColor = P_月など背景色

            '2行目
            If String.IsNullOrEmpty(KMK.Junkyo) Then
            Else
                ' Rows with a real conformance code get a dotted divider and the conformance name
                ' in the band under the subject name.
                If KMK.Junkyo <> "99" Then
                    ReportUnility.CreateLine(l, KMK.PrintX, Y1, KMK.PrintX + KMK.PrintW, Y1, LineStyle.Dot)

                    '準拠名
                    Dim CELL1 As GrapeCity.ActiveReports.SectionReportModel.TextBox = ReportUnility.CreateTextBox(l, P_道徳内容項目別フォント, KMK.PrintX, Y1, KMK.PrintW, P_道徳内容項目別準拠高さ * 2)

                    CELL1.Text = KMK.SeiNm
                    CELL1.Alignment = TextAlignment.Center
                    CELL1.VerticalAlignment = VerticalTextAlignment.Middle
                    CELL1.ShrinkToFit = True
                    CELL1.BackColor = P_月など背景色

                End If
            End If
        Next

        '科目枠(上枠)　セルC0～セルC2
        ReportUnility.CreateLine(l, 0, Y0, PrintX2, Y0, LineStyle.Solid)

        '科目枠(下枠)　セルC0～セルC2
        ReportUnility.CreateLine(l, 0, Y2, PrintX2, Y2, LineStyle.Solid)

    End Sub

    '***************************************************************************
    '機能：行高さ計算
    '
    '   引数：(IN)lstMonth  : 対象月配列
    '
    '   戻値：高さ
    '
    '   備考：
    '***************************************************************************
    Public Function GetHeight(ByVal lstMonth As List(Of Integer)) As Single

        ' Sums each row's PrintH, which is expected to be set already; lstMonth does not affect
        ' the result.
        Dim MAX As Single = 0

        For Each KMK As WK_KAMOKU In Me
            'レポートは一行版
            MAX += KMK.PrintH
        Next


        Return MAX
    End Function

    '***************************************************************************
    '機能：指定された月の単元の授業時数の合計を取得する
    '
    '   引数：(IN)CLobj : CLｵﾌﾞｼﾞｪｸﾄ
    '       ：Integer   : 単元を取得する月
    '
    '   戻値：単元時数と標準時数
    '
    '   備考：
    '***************************************************************************
    Public Function TangenTotalJisuu(ByVal CL As CL, ByVal intMonth As Integer) As Object()
        ' Same totals as TotalJisuu, returned boxed in an Object array with the unit total held as
        ' Integer and the standard total as Decimal.
        Dim T As Integer = 0
        Dim P As Decimal = 0
        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
            Else
                T += KMK.TangenJisuu(intMonth)
                P += CL.L_JD_JISUU.GetTukiJisuu(N_NEN, clsUtil.科目連番変換(KMK.SubjectCd, KMK.SeqNo, KMK.BaseFlg), intMonth)
            End If
        Next
        Dim RES() As Object = New Object(1) {}
        RES(0) = T
        RES(1) = P
        Return RES
    End Function

    '***************************************************************************
    '機能：指定された月の単元と予定の最大行数を取得する
    '
    '   引数：intMonth : 月
    '
    '   戻値：行数
    '
    '   備考：
    '***************************************************************************
    Public Function GetMaxLines(ByVal intMonth As Integer) As Integer

        ' Returns the largest line count any row needs for the month: the event count for the
        ' event row and the unit count for subject rows. SetYoteiInfo must have filled YOTEI for
        ' that month, or the Item lookup throws.
        Dim M As Integer = 0

        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
                Dim yotei As WK_YOTEI = KMK.YOTEI.Item(intMonth)

                If yotei.Count > M Then M = yotei.Count

            Else
                Dim TANGEN As List(Of WK_TANGEN) = KMK.TangenInMonth(intMonth)
                If TANGEN.Count > M Then M = TANGEN.Count
            End If
        Next

        Return M
    End Function

    '***************************************************************************
    '機能：Excel処理(共通)
    '
    '   引数：(IN)xls       : Excel.Application
    '       ：(IN)blnDotoku     : 道徳の場合True
    '       ：(IN)sngWidth1     : 単元記号幅
    '       ：(IN)sngWidth2     : 単元時数幅
    '       ：(IN)sngWidth3     : 単元名菻幅
    '       ：(IN)sngWidth4     : 時数幅
    '       ：(IN)intRow        : 行
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub OutputExcel(xls As ExcelUtility, blnDotoku As Boolean, sngWidth1 As Single, sngWidth2 As Single, _
        sngWidth3 As Single, sngWidth4 As Single, intRow As Integer)

        ' Excel columns start at 2. The event row takes one column and each subject row takes
        ' three (mark, lesson count, name). For example, an event row and two subjects occupy
        ' columns 2, 3–5 and 6–8, leaving C at 9.
        Dim C As Integer = 2

        For Each KMK As WK_KAMOKU In Me
            If KMK.SeqNo = 0 Then
                xls.ColWidth(C + 0) = sngWidth2
                KMK.OutputExcel(xls, blnDotoku, intRow, C)
                C += 1
            Else
                xls.ColWidth(C + 0) = sngWidth1
                xls.ColWidth(C + 1) = sngWidth2
                xls.ColWidth(C + 2) = sngWidth3
                KMK.OutputExcel(xls, blnDotoku, intRow, C)
                C += 3
            End If
        Next

        ' The two total columns follow the last row column; in the example above they are 9 and
        ' 10.
        C1 = C
        C2 = C + 1

        With xls

            .ColWidth(C1) = sngWidth4
            .ColWidth(C2) = sngWidth4

            ' The header row over both total columns is merged into one bordered cell, and the
            ' next row holds the two labels.
            .CellMerge(intRow, C1, intRow, C2)

            .Box(intRow, C1, intRow, C2, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)

            '背景色の設定
            .BackColor(intRow, C1) = P_月など背景色

            '時数
            .SetValue(intRow + 1, C1, False, True, "時数")
            .HorizontalAlignment(intRow + 1, C1) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
            .VerticalAlignment(intRow + 1, C1) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
            .Box(intRow + 1, C1, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)

            '背景色の設定
            .BackColor(intRow + 1, C1) = P_月など背景色

            '標準時数
            .SetValue(intRow + 1, C2, False, True, "標準時数")
            .HorizontalAlignment(intRow + 1, C2) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
            .VerticalAlignment(intRow + 1, C2) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
            .Box(intRow + 1, C2, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)

            '背景色の設定
            .BackColor(intRow + 1, C2) = P_月など背景色

        End With

    End Sub

    '***************************************************************************
    '機能：Excel処理
    '
    '   引数：(IN)xls       : Excel.Application
    '       ：(IN)CL        : CL
    '       ：(IN)sngWidth  : 単元記号幅
    '       ：(IN)intRow    : 行
    '
    '   戻値：なし
    '
    '   備考：
    '***************************************************************************
    Public Sub OutputExcel(xls As ExcelUtility, CL As CL, sngWidth As Single, intRow As Integer)

        '月別単元配当・道徳内容項目用
        Dim C As Integer = 2

        ' Content-item layout: each row gets exactly one column starting at 2, and the row records
        ' that column as both its C1 and C2 before writing its own cells.
        C1 = C

        With xls

            For Each KMK As WK_KAMOKU In Me
                .ColWidth(C) = sngWidth
                KMK.C1 = C
                KMK.C2 = C
                KMK.OutputExcel(xls, CL, intRow)

                C += 1
            Next

            ' C2 ends as the last row column. The top border on intRow and the bottom border on
            ' intRow + 2 frame the three header rows across all row columns.
            C2 = C - 1

            .Over(intRow, C1, intRow, C2, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
            .Under(intRow + 2, C1, intRow + 2, C2, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)

        End With

    End Sub

    '***************************************************************************
    '機能：行数(月別単元配当表)
    '
    '   引数：(IN)intMonth  : 月
    '
    '   戻値：行数
    '
    '   備考：
    '***************************************************************************
    Public Function GetDataCount(ByVal intMonth As Integer) As Integer

        ' Starts from the same maximum line count as GetMaxLines and requires YOTEI to be filled
        ' for the month.
        Dim R As Integer = 0

        For Each KMK As WK_KAMOKU In Me

            If KMK.SeqNo = 0 Then
                Dim yotei As WK_YOTEI = KMK.YOTEI.Item(intMonth)

                If yotei.Count > R Then R = yotei.Count

            Else
                Dim TANGEN As List(Of WK_TANGEN) = KMK.TangenInMonth(intMonth)

                If TANGEN.Count > R Then R = TANGEN.Count

            End If

        Next

        '合計出力フラグがTrueの場合
        If P_合計出力 = True Then
            'データ行数
            If R <= 2 Then
                ' With totals printed, a month needs at least 3 rows, and above 2 data rows it
                ' needs one extra row. For example, 2 lines give 3 and 5 lines give 6.
                R = 3
            Else
                R = R + 1
            End If
        Else
            ' Without totals only the minimum of 3 applies, so 5 lines stay 5.
            If R < 3 Then
                R = 3
            End If

        End If

        Return R
    End Function

End Class
