Imports ComClass
Imports ComShare
Imports ComShare.GL
Imports ComTeacher

''' <summary>
''' 計画の1行：科目、または SeqNo 0 の行事予定
''' </summary>
Partial Public Class WK_KAMOKU

#Region "プロパティ"
    Public Property KMK As JD_MSUBJECT = Nothing
    Public Property KamokuNm As String = String.Empty
    Public Property SubjectCd As Integer = 0
    Public Property SeqNo As Integer = 0
    Public Property BaseFlg As Integer = 0
    '標準時数(年間)
    Public Property HyojunJisuu As Decimal = 0
    '準拠
    Public Property Junkyo As String = String.Empty
    Public Property SeiNm As String = String.Empty
    Public Property BackColor As Color = C_科目背景
    Public Property ForeColor As Color = Color.Black
    '領域
    Public Property Box As Rectangle
    '時数枠
    Public Property JISU As New List(Of WK_JISUU)
    Public Property TotalJisuu As Decimal = 0
    '単元(並び順)と削除された教科書単元
    Public Property TANGEN As New List(Of WK_TANGEN)
    Public Property REMOVED As New List(Of WK_TANGEN)
    '行事予定(月ごと)
    Public Property YOTEI As Dictionary(Of Integer, WK_YOTEI)
    '単元追加ボタン
    Public Property TangenAddButton As WK_ADDBUTTON = Nothing
#End Region

#Region "単元"
    '***************************************************************************
    '機能：単元を時数のある枠に順に並べ、領域を設定する
    '***************************************************************************
    Public Sub SetTangenInfo()
        ' The add button is created on the first layout only and keeps this row as its owner, so
        ' DrawTangen and RightPosition depend on SetTangenInfo having run at least once.
        If TangenAddButton Is Nothing Then TangenAddButton = New WK_ADDBUTTON With {.KMK = Me}

        ' Every slot is unassigned first, so slots that no unit reaches end up with TAN Nothing,
        ' and TangenJisuu and HaveOverFlow count only what this pass assigns.
        For Each J As WK_JISUU In JISU
            J.TAN = Nothing
        Next

        ' i is one cursor shared by all units, so each unit takes slots from where the previous
        ' unit stopped. X carries the previous unit's right edge so that a unit with no slots is
        ' placed just after it.
        Dim i As Integer = 0
        Dim X As Integer = 0
        For Each T As WK_TANGEN In TANGEN
            T.JISU.Clear()
            ' Fractional hours take a whole slot: 2.5 hours needs 3 slots, and 0 hours needs none.
            Dim N As Integer = CInt(Math.Ceiling(T.Jisuu))
            ' Slots with JisuuUmu False are passed over and stay unassigned. When the slots run
            ' out, this unit and every later one get fewer slots than they need.
            While N > 0 AndAlso i < JISU.Count
                If JISU(i).JisuuUmu Then
                    JISU(i).TAN = T
                    T.JISU.Add(JISU(i))
                    N -= 1
                End If
                i += 1
            End While

            If T.JISU.Count > 0 Then
                Dim L As WK_JISUU = T.JISU(T.JISU.Count - 1)
                ' The box runs from the first slot's X to the right edge of the last slot, so it
                ' also covers any skipped slots between them. For example, a first X of 100 and a
                ' last slot at X 160 with width 20 give width 80.
                X = T.JISU(0).X
                T.Box = New Rectangle(X, Box.Top, L.X + L.Width - X, Box.Height)
                X = T.Box.Right
            Else
                ' A unit without slots gets a zero-width box. DrawTangen skips it and TangenAt can
                ' never hit it, because Rectangle.Contains is false when the width is 0.
                T.Box = New Rectangle(X, Box.Top, 0, Box.Height)
            End If
        Next
    End Sub

    '分割元の単元
    Public Function Find(T As WK_TANGEN) As WK_TANGEN
        ' Only TANGEN is searched, not REMOVED. Among the units that share the textbook unit code,
        ' the one with BunkatuNo 0 is returned, or Nothing if there is none.
        For Each X As WK_TANGEN In TANGEN
            If X.KYO.KyoukashoTangenCd = T.KYO.KyoukashoTangenCd AndAlso X.KYO.BunkatuNo = 0 Then Return X
        Next
        Return Nothing
    End Function

    '指定位置の単元
    Public Function TangenAt(p As Point) As WK_TANGEN
        ' The first unit in display order wins; the boxes built by SetTangenInfo do not overlap.
        For Each X As WK_TANGEN In TANGEN
            If X.Box.Contains(p) Then Return X
        Next
        Return Nothing
    End Function

    '指定月に掛かる単元
    Public Function TangenInMonth(intMonth As Integer) As List(Of WK_TANGEN)
        Dim LST As New List(Of WK_TANGEN)
        ' Each unit is added at most once and in TANGEN order, because the inner loop stops at the
        ' first matching slot.
        For Each T As WK_TANGEN In TANGEN
            'その月(年度末を越えた枠は除く)の時数枠を使うか
            For Each J As WK_JISUU In T.JISU
                If J.MONTH = intMonth AndAlso Not J.OverFlow Then
                    LST.Add(T)
                    Exit For
                End If
            Next
        Next
        Return LST
    End Function

    '指定月の単元時数(実時数)
    Public Function TangenJisuu(intMonth As Integer) As Integer
        ' This counts assigned slots, not hours, so a 2.5-hour unit counts as 3. Slots past the
        ' end of the year are excluded.
        Dim N As Integer = 0
        For Each J As WK_JISUU In JISU
            If J.TAN IsNot Nothing AndAlso J.MONTH = intMonth AndAlso Not J.OverFlow Then N += 1
        Next
        Return N
    End Function

    '単元が年度末を越えているか
    Public Function HaveOverFlow() As Boolean
        For Each J As WK_JISUU In JISU
            If J.OverFlow AndAlso J.TAN IsNot Nothing Then Return True
        Next
        Return False
    End Function

    '右端(True:単元まで、False:追加ボタンまで)
    Public Function RightPosition(blnTangen As Boolean) As Integer
        Dim R As Integer = 0
        ' The last unit's Box.Right is the furthest right edge, because SetTangenInfo lays the
        ' units out left to right. With no units the result is 0.
        If TANGEN.Count > 0 Then R = TANGEN(TANGEN.Count - 1).Box.Right
        ' The button may still be Nothing if SetTangenInfo has not run yet. In that case only the
        ' units are measured.
        If blnTangen = False AndAlso TangenAddButton IsNot Nothing Then R = Math.Max(R, TangenAddButton.RightPosition())
        Return R
    End Function

    '分類項目を持つ単元があるか
    Public Function HaveBunrui(intId As Integer) As Boolean
        ' Removed units are searched too, so a category still counts as in use while only a
        ' removed unit holds it.
        For Each T As WK_TANGEN In TANGEN.Concat(REMOVED)
            If T.Bunrii.Contains(intId) Then Return True
        Next
        Return False
    End Function

    '分類項目の解除
    Public Sub UnsetBunrui(intId As Integer)
        For Each T As WK_TANGEN In TANGEN.Concat(REMOVED)
            ' The loop walks backward so that RemoveAt does not skip the next element, and every
            ' copy of intId is removed.
            For i As Integer = T.Bunrii.Count - 1 To 0 Step -1
                If T.Bunrii(i) = intId Then T.Bunrii.RemoveAt(i)
            Next
        Next
    End Sub
#End Region

#Region "描画"
    '科目名(縦書き)
    Public Sub DrawKamoku(g As Graphics)
        Dim B As Color = BackColor
        ' SeqNo 0 marks the school-events row, which always uses the events background whatever
        ' BackColor is set to.
        If SeqNo = 0 Then B = C_行事予定背景
        g.FillRectangle(New SolidBrush(B), Box)
        ' Lines are drawn at Bottom-1 and Right-1 because a Rectangle's Bottom and Right lie just
        ' outside it.
        g.DrawLine(New Pen(C_線色), Box.Left, Box.Bottom - 1, Box.Right, Box.Bottom - 1)
        g.DrawLine(New Pen(C_線色), Box.Right - 1, Box.Top, Box.Right - 1, Box.Bottom)
        DrawString(g, Box, ForeColor, KamokuNm, TextType.科目)
    End Sub

    '単元パネルと追加ボタン
    Public Sub DrawTangen(g As Graphics)
        For Each T As WK_TANGEN In TANGEN
            If T.Box.Width = 0 Then Continue For
            ' The panel is one pixel narrower and two pixels shorter than the box, so its border
            ' stays inside the box and leaves a gap before the next row.
            Dim R As New Rectangle(T.Box.X, T.Box.Y, T.Box.Width - 1, T.Box.Height - 2)
            g.FillRectangle(New SolidBrush(If(T.Selected, C_選択時のパネル背景, C_パネル背景単元)), R)
            '色付け(分類項目・道徳内容項目)
            If N_Color IsNot Nothing AndAlso If(N_Color.Bunrui, T.Bunrii, T.Dotoku).Contains(N_Color.ID) Then
                g.FillRectangle(New SolidBrush(C_色設定), R)
            End If
            g.DrawRectangle(New Pen(If(T.Selected, C_選択時のパネル枠, C_線色)), R)
            DrawString(g, R, Color.Black, T.TangenNm, TextType.単元)
        Next
        ' This throws if SetTangenInfo has never been called, because the button is only created
        ' there.
        TangenAddButton.DrawButton(g)
    End Sub

    '行事予定(各月の行、休日は赤、収まらない場合はスクロールマーク)
    Public Sub DrawGyojiYotei(g As Graphics)
        ' The list is rebuilt on each paint, so it holds only the marks of the current drawing for
        ' hit testing. AddScrollMark fills it.
        N_UPDOWN = New List(Of WK_SCROLL)
        For Each Y As WK_YOTEI In YOTEI.Values
            If Y.YoteiList Is Nothing Then Continue For
            Dim B As Rectangle = Y.Box
            g.FillRectangle(New SolidBrush(C_パネル背景行事), B)
            g.DrawLine(New Pen(C_線色), B.Right - 1, B.Top, B.Right - 1, B.Bottom)

            Dim H As Integer = B.Top + 2
            Dim i As Integer = Y.Offset
            ' Lines are drawn from Offset while a whole line still fits. With a top of 0, a bottom
            ' of 50 and a line height of 15, H takes 2, 17 and 32 (32+15=47 fits), and 47 stops
            ' the loop, so 3 lines are drawn.
            While i < Y.YoteiList.Count AndAlso H + Y.StringHeight <= B.Bottom
                Dim L() As Object = Y.YoteiList(i)
                ' L(0) = 1 marks a holiday, drawn in red. The text width leaves 8 pixels of margin
                ' plus room for a scroll mark.
                DrawString(g, New Rectangle(B.X + 4, H, B.Width - 8 - C_マークサイズ, Y.StringHeight), If(CInt(L(0)) = 1, Color.Red, Color.Black), CStr(L(1)), TextType.行事予定)
                H += Y.StringHeight
                i += 1
            End While

            ' An up mark appears when earlier lines are scrolled away, and a down mark when i
            ' stopped before the last line.
            If Y.Offset > 0 Then AddScrollMark(g, Y, True)
            If i < Y.YoteiList.Count Then AddScrollMark(g, Y, False)
        Next
    End Sub

    'スクロールマーク(三角)を描いて N_UPDOWN に登録
    Private Sub AddScrollMark(g As Graphics, Y As WK_YOTEI, blnUp As Boolean)
        Dim S As Integer = C_マークサイズ
        ' The mark is an S-by-S square, 2 pixels in from the right edge and from the top or
        ' bottom.
        Dim R As New Rectangle(Y.Box.Right - S - 2, If(blnUp, Y.Box.Top + 2, Y.Box.Bottom - S - 2), S, S)
        Dim P() As Point
        If blnUp Then
            ' The up triangle has its base at the bottom and its apex at the top center; the down
            ' triangle is the reverse.
            P = {New Point(R.Left, R.Bottom), New Point(R.Right, R.Bottom), New Point(R.Left + S \ 2, R.Top)}
        Else
            P = {New Point(R.Left, R.Top), New Point(R.Right, R.Top), New Point(R.Left + S \ 2, R.Bottom)}
        End If
        g.FillPolygon(New SolidBrush(C_行事予定スクロール), P)
        ' The square, month and direction are recorded so that a click can be matched to a mark
        ' and a scroll direction.
        N_UPDOWN.Add(New WK_SCROLL With {.Box = R, .MONTH = Y.MONTH, .Up = blnUp})
    End Sub
#End Region

#Region "保存"
    '***************************************************************************
    '機能：この科目の単元(N_NEN)を TCN の単元・分類・道徳リストへ書き戻す(何度呼んでも同じ)
    '***************************************************************************
    Public Sub SaveData(TCN As TCN, CL As CL)
        ' Rows store the converted subject key, not SeqNo, so matching and writing both use SEQ.
        Dim SEQ As Integer = clsUtil.科目連番変換(SubjectCd, SeqNo, BaseFlg)
        Dim LST As LIST_TC_KYOUKASHO_TANGEN = TCN.L_TC_KYOUKASHO_TANGEN

        '今の行(とその分類・道徳)を取り除く
        Dim OLD As New List(Of TC_KYOUKASHO_TANGEN)
        For Each D As TC_KYOUKASHO_TANGEN In LST
            If D.Nen = N_NEN AndAlso D.SubjectSeqNo = SEQ Then OLD.Add(D)
        Next
        ' The new rows go back where the first old row stood, or at the end when this subject had
        ' none.
        Dim POS As Integer = If(OLD.Count > 0, LST.IndexOf(OLD(0)), LST.Count)
        ' The keys cover the old rows and every current or removed unit, so their category and
        ' moral links are all cleared before being rebuilt. Repeated calls therefore do not
        ' duplicate links.
        Dim KEYS As New List(Of TC_KYOUKASHO_TANGEN)(OLD)
        For Each T As WK_TANGEN In TANGEN.Concat(REMOVED)
            KEYS.Add(T.KYO)
        Next
        ' Removal walks backward so that indexes stay valid.
        For i As Integer = LST.Count - 1 To 0 Step -1
            If OLD.Contains(LST(i)) Then LST.RemoveAt(i)
        Next
        結び付き消去(TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU, KEYS)
        結び付き消去(TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU, KEYS)

        '単元(表示順)、削除された単元の順に書き込む
        Dim NEW_ROWS As New List(Of TC_KYOUKASHO_TANGEN)
        Dim JUN As Integer = 0
        For Each T As WK_TANGEN In TANGEN.Concat(REMOVED)
            JUN += 1
            ' The unit's own row object is updated in place, and that same object is inserted
            ' below.
            With T.KYO
                .Nendo = clsGlobal.G_Nendo
                .Nen = N_NEN
                .SubjectCd = SubjectCd
                .SubjectSeqNo = SEQ
                .TangenNm = T.TangenNm
                .Jisuu = T.Jisuu
                .JisakuFlg = T.Jisaku
                ' Removed units are written after the visible ones with SakujoFlg 1, so their rows
                ' and links are kept.
                .SakujoFlg = If(REMOVED.Contains(T), 1, 0)
                .HyojiJun = JUN
                For Each ID As Integer In T.Bunrii
                    TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.Add(New TC_KYOKASHO_BUNRUI_KOMOKU With {.Nen = N_NEN, .KyoukashoTangenCd = T.KYO.KyoukashoTangenCd, .BunkatuNo = T.KYO.BunkatuNo, .BunruiId = ID})
                Next
                For Each ID As Integer In T.Dotoku
                    TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.Add(New TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU With {.Nen = N_NEN, .KyoukashoTangenCd = T.KYO.KyoukashoTangenCd, .BunkatuNo = T.KYO.BunkatuNo, .DotokuId = ID})
                Next
            End With
            NEW_ROWS.Add(T.KYO)
        Next
        ' All rows for this subject are inserted as one block, in display order followed by
        ' removed units.
        LST.InsertRange(POS, NEW_ROWS)
    End Sub

    '学年 N_NEN の KEYS の単元との結び付き(分類・道徳)を取り除く
    Private Shared Sub 結び付き消去(L As IList, KEYS As List(Of TC_KYOUKASHO_TANGEN))
        ' The loop walks backward for RemoveAt. B is read late-bound, so the same loop serves both
        ' link list types.
        For i As Integer = L.Count - 1 To 0 Step -1
            Dim B As Object = L(i)
            ' Only links for grade N_NEN are cleared; other grades keep theirs even when the codes
            ' match.
            If B.Nen <> N_NEN Then Continue For
            For Each K As TC_KYOUKASHO_TANGEN In KEYS
                ' A link matches on both the textbook unit code and the split number. Exit For
                ' stops index i from being removed a second time.
                If K.KyoukashoTangenCd = B.KyoukashoTangenCd AndAlso K.BunkatuNo = B.BunkatuNo Then
                    L.RemoveAt(i)
                    Exit For
                End If
            Next
        Next
    End Sub
#End Region

End Class
