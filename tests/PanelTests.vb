Imports ComShare.GL

''' <summary>
''' 年間指導計画パネル(NenkanSidoBase / NenkanSidoCombo)：表示、拡大縮小、時数、学年、単元の編集、色付け
''' </summary>
Public Class PanelTests

    '単元が２つ以上ある最初の科目
    Private Shared Function Kamoku() As WK_KAMOKU
        ' Skips the SeqNo 0 entry and needs at least two units, because the tests compare a unit
        ' with its successor.
        Return N_KAMOKU.First(Function(k) k.SeqNo <> 0 AndAlso k.TANGEN.Count >= 2)
    End Function

    <Fact>
    Public Sub 学年1の計画に教科書から取り込んだ科目と単元が並ぶ()
        Using f = TestEnv.OpenForm()
            ' The entry at index 0 has SeqNo 0 and is not a subject. Other tests read the event
            ' schedule from it.
            Assert.Equal(0, N_KAMOKU(0).SeqNo)
            Dim subj = N_KAMOKU.Where(Function(k) k.SeqNo <> 0).ToList()
            Assert.NotEmpty(subj)
            '見本データの単元表は空なので、計画の科目の教科書単元が取り込まれている
            Dim 期待 = f.pnlSido.P_FX.L_TANGEN.Where(Function(u) u.Nen = 1 AndAlso subj.Any(Function(k) k.SubjectCd = u.SubjectCd)).Select(Function(u) u.KyoukashoTangenCd).OrderBy(Function(x) x)
            Assert.Equal(期待, clsGlobal.C_TCN.L_TC_KYOUKASHO_TANGEN.Where(Function(t) t.Nen = 1).Select(Function(t) t.KyoukashoTangenCd).OrderBy(Function(x) x))
            For Each k In subj
                ' 科目連番変換 combines code, SeqNo and base flag into the SubjectSeqNo key that the
                ' unit rows use.
                Dim seq = ComShare.clsUtil.科目連番変換(k.SubjectCd, k.SeqNo, k.BaseFlg)
                ' Only rows not flagged as deleted are compared, and they must match the plan's
                ' units in order.
                Dim rows = clsGlobal.C_TCN.L_TC_KYOUKASHO_TANGEN.Where(Function(d) d.Nen = 1 AndAlso d.SubjectSeqNo = seq AndAlso d.SakujoFlg = 0)
                Assert.Equal(rows.Select(Function(d) d.TangenNm), k.TANGEN.Select(Function(t) t.TangenNm))
                '単元は順に左から並ぶ
                For i = 1 To k.TANGEN.Count - 1
                    ' Adjacent unit boxes may touch but never overlap.
                    Assert.True(k.TANGEN(i - 1).Box.Right <= k.TANGEN(i).Box.Left)
                Next
            Next
            ' The content is wider than one page, so horizontal scrolling has somewhere to go.
            Assert.True(f.pnlSido.P_HS.Maximum > f.pnlSido.P_HS.LargeChange)
        End Using
    End Sub

    <Fact>
    Public Sub 拡大縮小は端で止まる()
        Using f = TestEnv.OpenForm()
            Dim p = f.pnlSido
            Dim w = N_DAYW, m = p.P_HS.Maximum, h = N_科目高さ
            p.ZoomUp()
            Assert.True(N_DAYW > w AndAlso N_科目高さ > h AndAlso p.P_HS.Maximum > m)
            ' After six ZoomUp calls in total, the scale stops at 5. A further call leaves the day
            ' width unchanged.
            For i = 1 To 5 : p.ZoomUp() : Next
            Assert.Equal(5, N_SCALE)
            Dim wMax = N_DAYW
            p.ZoomUp()
            Assert.Equal(wMax, N_DAYW)
            ' Six ZoomDown calls from 5 bottom out at scale 1, narrower than where the test
            ' started.
            For i = 1 To 6 : p.ZoomDown() : Next
            Assert.Equal(1, N_SCALE)
            Assert.True(N_DAYW < w AndAlso p.P_HS.Maximum < m)
            '編集内容は拡大縮小で消えない
            Dim k = Kamoku()
            p.ChangeJisuu(k.TANGEN(0), 1)
            Dim j = k.TANGEN(0).Jisuu
            ' Two steps up from 1 reach scale 3, where the day width equals the initial w. So the
            ' form opens at scale 3.
            p.ZoomUp() : p.ZoomUp()
            Assert.Equal(3, N_SCALE)
            Assert.Equal(w, N_DAYW)
            ' Zooming rebuilds the layout but keeps the edited hours and the matching slot count.
            Assert.Equal(j, k.TANGEN(0).Jisuu)
            Assert.Equal(CInt(j), k.TANGEN(0).JISU.Count)
        End Using
    End Sub

    <Fact>
    Public Sub 時数表示は月の単元時数を合計する()
        Using f = TestEnv.OpenForm()
            Dim vh = f.pnlSido.P_VS.LargeChange
            f.chkJisuu.Checked = True
            ' Showing the hours row shrinks the vertical page size by that row's height.
            Assert.Equal(vh - NenkanSidoConst.C_時数高さ, f.pnlSido.P_VS.LargeChange)
            ' Counts April slots that are not overflow across all units. The first value of
            ' TotalJisuu for April must equal that count as a Decimal.
            Dim n = N_KAMOKU.Sum(Function(k) k.TANGEN.Sum(Function(t) t.JISU.Where(Function(x) x.MONTH = 4 AndAlso Not x.OverFlow).Count()))
            Assert.True(n > 0)
            Assert.Equal(CDec(n), N_KAMOKU.TotalJisuu(clsGlobal.C_CL, 4)(0))
            '時数の行を押しても、その下に隠れた単元は選ばれない
            Dim p = f.pnlSido
            ' Screen Y in the middle of the hours row, which sits just above the horizontal scroll
            ' bar.
            Dim y = p.ClientSize.Height - p.P_HS.Height - NenkanSidoConst.C_時数高さ \ 2
            ' Finds a unit lying under that row in content coordinates (screen Y minus the month
            ' header plus vertical scroll). The click would hit this unit if the hours row did not
            ' take it.
            Dim u = N_KAMOKU.SelectMany(Function(k) k.TANGEN).First(Function(x) x.Box.Contains(x.Box.Left + 1, y - NenkanSidoConst.C_月高さ + p.P_VS.Value))
            ' Content X becomes screen X by adding the subject column width and subtracting the
            ' horizontal scroll.
            Mouse(p, "OnMouseDown", New Point(u.Box.Left + 1 + NenkanSidoConst.C_科目幅 - p.P_HS.Value, y))
            Assert.False(u.Selected)
            f.chkJisuu.Checked = False
        End Using
    End Sub

    <Fact>
    Public Sub 時数の増減で後ろの単元がずれ1未満にならない()
        Using f = TestEnv.OpenForm()
            Dim p = f.pnlSido, k = Kamoku()
            Dim t = k.TANGEN(0), nx = k.TANGEN(1)
            Dim j = t.Jisuu, x = nx.Box.Left
            ' ChangeJisuu returns True when it applies the change. The next unit then starts right
            ' after t's new last slot.
            Assert.True(p.ChangeJisuu(t, 1))
            Assert.Equal(j + 1, t.KYO.Jisuu)
            Assert.Equal(t.JISU.Last.X + t.JISU.Last.Width, nx.Box.Left)
            Assert.True(nx.Box.Left > x)
            p.ChangeJisuu(t, -1)
            ' Undoing the increase puts the next unit back at its original left edge.
            Assert.Equal(x, nx.Box.Left)
            While t.Jisuu > 1 : p.ChangeJisuu(t, -1) : End While
            ' Once t is down to one hour, a further decrease is refused with False and the hours
            ' stay at 1.
            Assert.False(p.ChangeJisuu(t, -1))
            Assert.Equal(1D, t.Jisuu)
        End Using
    End Sub

    <Fact>
    Public Sub 移動マークを最後の単元の後ろまで引くと最後になる()
        Using f = TestEnv.OpenForm()
            Dim p = f.pnlSido, k = Kamoku()
            Dim a = k.TANGEN(0), z = k.TANGEN.Last
            ' Expected order: the first unit moved to the end, with the others unchanged.
            Dim 期待 = k.TANGEN.Skip(1).Concat({a}).ToArray()
            '単元を選び、左端の移動マークを押して最後の単元の右端で離す
            Dim mark = Screen(p, New Rectangle(a.Box.Left, a.Box.Top, 4, a.Box.Height))
            Mouse(p, "OnMouseDown", mark)
            ' The first press selects the unit. The second press on the mark starts the drag.
            Mouse(p, "OnMouseDown", mark)
            ' The drop point is the last two pixels of the last unit's box.
            Dim drop = Screen(p, New Rectangle(z.Box.Right - 2, z.Box.Top, 2, z.Box.Height))
            Mouse(p, "OnMouseMove", drop)
            Mouse(p, "OnMouseUp", drop)
            Assert.Equal(期待, k.TANGEN.ToArray())
            ' The moved unit now begins exactly where the former last unit ends.
            Assert.Equal(z.Box.Right, a.Box.Left)
        End Using
    End Sub

    <Fact>
    Public Sub 削除と復元と自作単元()
        Using f = TestEnv.OpenForm()
            Dim p = f.pnlSido, k = Kamoku()
            Dim n = k.TANGEN.Count
            '教科書単元 → REMOVED → 復元で最後へ
            Dim t = k.TANGEN.First(Function(x) x.Jisaku <> 1 AndAlso Not x.BunkatuFlag)
            p.DeleteTangen(t)
            Assert.DoesNotContain(t, k.TANGEN)
            Assert.Contains(t, k.REMOVED)
            ' Passing an existing unit restores it at the end and takes it out of REMOVED.
            p.AddTangen(k, t, Nothing)
            Assert.Same(t, k.TANGEN.Last)
            Assert.DoesNotContain(t, k.REMOVED)
            '自作単元：1時間で最後へ、削除すると消える
            Dim s = p.AddTangen(k, Nothing, "テスト単元")
            Assert.Same(s, k.TANGEN.Last)
            Assert.Equal(1, s.Jisaku)
            Assert.Equal(1, s.KYO.JisakuFlg)
            Assert.Equal(1D, s.KYO.Jisuu)
            Assert.False(clsGlobal.C_TCN.L_TC_KYOUKASHO_TANGEN.Any(Function(d) d.KyoukashoTangenCd = s.KYO.KyoukashoTangenCd))
            ' Deleting a self-made unit discards it completely, so the unit count returns to n.
            p.DeleteTangen(s)
            Assert.DoesNotContain(s, k.TANGEN)
            Assert.DoesNotContain(s, k.REMOVED)
            Assert.Equal(n, k.TANGEN.Count)
            '分割単元：時数は分割元へ戻る
            Dim moto = k.TANGEN(0), mj = moto.Jisuu
            ' Builds a split piece that shares the source's textbook code, with BunkatuNo 1.
            Dim b As New WK_TANGEN With {.KMK = k, .TangenNm = "分割", .BunkatuFlag = True, .BunkatuMoto = moto,
                .KYO = New ComTeacher.TC_KYOUKASHO_TANGEN With {.KyoukashoTangenCd = moto.KYO.KyoukashoTangenCd, .BunkatuNo = 1}}
            b.Jisuu = 2
            k.TANGEN.Insert(1, b)
            p.DeleteTangen(b)
            ' Deleting the piece returns its 2 hours to the source, giving mj + 2.
            Assert.Equal(mj + 2, moto.Jisuu)
            Assert.DoesNotContain(b, k.TANGEN)
            Assert.DoesNotContain(b, k.REMOVED)
        End Using
    End Sub

    '単元の左下の色(色付けは C_色設定 を重ねるので緑が下がる)
    Private Shared Function Tinted(t As WK_TANGEN) As Boolean
        ' Samples the pixel 2 in and 5 up from the box's bottom-left corner in P_IMAGE2. Green
        ' below 240 counts as tinted.
        Return N_KAMOKU.P_IMAGE2.GetPixel(t.Box.Left + 2, t.Box.Bottom - 5).G < 240
    End Function

    <Fact>
    Public Sub 項目を選ぶと結び付いた単元だけ色が付く()
        Using f = TestEnv.OpenForm()
            Dim all = N_KAMOKU.SelectMany(Function(k) k.TANGEN).ToList()
            ' The combo has one entry per classification item plus one extra. With nothing chosen,
            ' N_Color is Nothing and no unit is tinted.
            Assert.Equal(clsGlobal.C_TCN.L_TC_BUNRUI_KOMOKU.Count + 1, f.cmbColor.Items.Count)
            Assert.Null(N_Color)
            Assert.DoesNotContain(all, Function(t) Tinted(t))
            '単元に使われている分類項目を選ぶ
            Dim i = Enumerable.Range(1, f.cmbColor.Items.Count - 1).First(Function(x) all.Any(Function(t) t.Bunrii.Contains(f.cmbColor.Items(x).ID)))
            f.cmbColor.SelectedIndex = i
            Assert.Equal(f.cmbColor.Items(i).ID, N_Color.ID)
            For Each t In all
                ' The tint must follow links exactly: linked units are tinted and all others are
                ' not.
                Assert.Equal(t.Bunrii.Contains(N_Color.ID), Tinted(t))
            Next
            '道徳：学年の内容項目
            f.rdbColor2.Checked = True
            ' Moral-education mode refills the combo with grade-1 content items plus one entry,
            ' and clears both the selection and the tint.
            Assert.Equal(clsGlobal.C_TCN.L_TC_DOTOKU_NAIYO_KOMOKU.FindListByNen(1).Count + 1, f.cmbColor.Items.Count)
            Assert.Null(N_Color)
            Assert.DoesNotContain(all, Function(t) Tinted(t))
            f.rdbColor1.Checked = True
        End Using
    End Sub

    'パネルの保護メソッド(マウス)を呼ぶ
    Private Shared Sub Mouse(p As NenkanSidoBase, name As String, pt As Point)
        ' Calls the non-public instance method named name by reflection, passing a single left
        ' click at pt.
        GetType(NenkanSidoBase).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)})
    End Sub

    '内容座標を画面座標に
    Private Shared Function Screen(p As NenkanSidoBase, r As Rectangle) As Point
        ' Converts the centre of r from content to panel coordinates: add the subject column width
        ' and month header height, then subtract both scroll values.
        Return New Point(r.Left + r.Width \ 2 + NenkanSidoConst.C_科目幅 - p.P_HS.Value, r.Top + r.Height \ 2 + NenkanSidoConst.C_月高さ - p.P_VS.Value)
    End Function

    <Fact>
    Public Sub スクロールした先で行事予定の下マークを押すと次の行が出る()
        Using f = TestEnv.OpenForm()
            Dim p = f.pnlSido
            Dim S = N_UPDOWN.First(Function(x) Not x.Up)
            ' Scrolls so the marker sits 10 pixels inside the view, clamped to the last valid
            ' value, Maximum − LargeChange + 1.
            p.P_HS.Value = Math.Min(S.Box.Left - 10, p.P_HS.Maximum - p.P_HS.LargeChange + 1)
            Mouse(p, "OnMouseDown", Screen(p, S.Box))
            ' Clicking the down marker shows the next line (Offset 1) and an up marker for that
            ' month appears.
            Assert.Equal(1, N_KAMOKU(0).YOTEI(S.MONTH).Offset)
            Assert.Contains(N_UPDOWN, Function(x) x.Up AndAlso x.MONTH = S.MONTH)
        End Using
    End Sub

    <Fact>
    Public Sub 単元の上で止まると名前が出る()
        Using f = TestEnv.OpenForm()
            Dim t = Kamoku().TANGEN(1)
            Mouse(f.pnlSido, "OnMouseMove", Screen(f.pnlSido, t.Box))
            Dim sw = Stopwatch.StartNew()
            ' The tooltip appears after a delay, so this pumps messages for up to 3 seconds until
            ' it is visible.
            While Not f.ttpSido.Visible AndAlso sw.ElapsedMilliseconds < 3000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.True(f.ttpSido.Visible)
            Assert.Equal(t.TangenNm, f.ttpSido.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub デバッグ出力に科目と単元と枠()
        ' The environment variable turns on the debug dump. Finally resets it and restores the
        ' console even if the form throws.
        Environment.SetEnvironmentVariable("NENKAN_CHOKOZAI", "1")
        Dim sw As New IO.StringWriter, o = Console.Out
        Try
            Using f = TestEnv.OpenForm()
                Console.SetOut(sw)
                ' Clicking inside the Using means the form is disposed before the console is
                ' restored.
                f.ComButton1.PerformClick()
            End Using
        Finally
            Console.SetOut(o)
            Environment.SetEnvironmentVariable("NENKAN_CHOKOZAI", Nothing)
        End Try
        Dim t = Kamoku().TANGEN(1)
        Assert.Contains(Kamoku().KamokuNm, sw.ToString())
        ' The expected line is two spaces, then the unit name, its hours, and the index of its
        ' first slot in the subject's slot list.
        Assert.Contains(String.Format("  {0} {1}時間 枠{2}-", t.TangenNm, t.Jisuu, Kamoku().JISU.IndexOf(t.JISU(0))), sw.ToString())
    End Sub
End Class
