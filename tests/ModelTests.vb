Imports ComShare.GL

''' <summary>
''' 計画のモデル(DIC_MONTH, WK_KAMOKU, WK_TANGEN, WK_YOTEI)：プログラムが起動時に作る学年1の計画で確かめる
''' </summary>
Public Class ModelTests

    ''' <summary>
    ''' Looks up the subject whose SubjectCd is 1. First throws if the startup plan has no such
    ''' subject, so every test in this class relies on it being present.
    ''' </summary>
    Private Shared Function 国語() As WK_KAMOKU
        Return N_KAMOKU.First(Function(k) k.SubjectCd = 1)
    End Function

    <Fact>
    Public Sub 月の授業日数は学期中の平日から休日を除き幅は日数分()
        Using f = TestEnv.OpenForm()
            '2026年4月：1学期は4/6から(平日19日)、4/29(昭和の日)が休日
            Assert.Equal(18, N_MONTH(4).DAYS)
            ' A month's width W is its class-day count times the per-day width N_DAYW. For
            ' example, 18 days give 18 × N_DAYW pixels.
            Assert.Equal(18 * N_DAYW, N_MONTH(4).W)
            '7月は1学期の終わり(7/20)まで、8月は授業日が無く幅も無い
            Assert.Equal(14, N_MONTH(7).DAYS)
            Assert.Equal(0, N_MONTH(8).DAYS)
            Assert.Equal(0, N_MONTH(8).W)
            ' Months sit side by side in key order, so May's X is exactly where April's width
            ' ends, because April is the first key and starts at X 0 plus W.
            Assert.Equal(N_MONTH(4).W, N_MONTH(5).X)
            ' The keys run in school-year order, April to March, which is why March is treated as
            ' the rightmost month below.
            Assert.Equal({4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2, 3}, N_MONTH.Keys.ToArray())
            ' The plan image ends exactly at March's right edge, so no columns follow the last
            ' month.
            Assert.Equal(N_MONTH(3).X + N_MONTH(3).W, N_MONTH.P_IMAGE.Width)
        End Using
    End Sub

    <Fact>
    Public Sub 単元はn時間でn枠を使い次の単元はその後から()
        Using f = TestEnv.OpenForm()
            Dim k = 国語()
            Dim t0 = k.TANGEN(0), t1 = k.TANGEN(1)
            ' A unit with Jisuu hours takes exactly that many slots. Each of those slots has hours
            ' and points back to the unit through TAN.
            Assert.Equal(CInt(t0.Jisuu), t0.JISU.Count)
            Assert.All(t0.JISU, Sub(j) Assert.True(j.JisuuUmu AndAlso j.TAN Is t0))
            '次の単元は、前の単元の最後の枠の次にある時数のある枠から
            Dim i = k.JISU.IndexOf(t0.JISU.Last()) + 1
            While Not k.JISU(i).JisuuUmu : i += 1 : End While
            Assert.Same(k.JISU(i), t1.JISU(0))
            ' A unit's box starts at the X of its first slot. Every unit of a subject shares the
            ' subject row's top edge.
            Assert.Equal(t0.JISU(0).X, t0.Box.Left)
            Assert.Equal(k.Box.Top, t1.Box.Top)
            ' A point one pixel inside the box must hit-test back to the same unit through
            ' TangenAt.
            Assert.Same(t1, k.TangenAt(New Point(t1.Box.Left + 1, t1.Box.Top + 1)))
            '7月の後の8月(時数なし)を越えても続く
            Assert.Equal(k.JISU.Where(Function(j) j.TAN IsNot Nothing).Count, k.TANGEN.Sum(Function(t) t.JISU.Count))
        End Using
    End Sub

    <Fact>
    Public Sub 年度を越えた単元はあふれ枠に入る()
        Using f = TestEnv.OpenForm()
            Dim k = 国語()
            ' Precondition: the plan starts with no overflow, so the two overflow slots counted
            ' below come only from this edit.
            Assert.False(k.HaveOverFlow())
            Dim last = k.TANGEN.Last()
            '年間の時数より2時間多くする
            last.Jisuu += k.TotalJisuu - k.TANGEN.Sum(Function(t) t.Jisuu) + 2
            ' SetTangenInfo re-lays the slots for the new hours. Without it, JISU would still
            ' reflect the old count and no overflow would appear.
            k.SetTangenInfo()
            Assert.Equal(2, last.JISU.Where(Function(j) j.OverFlow).Count)
            Assert.True(k.HaveOverFlow())
            Assert.True(N_KAMOKU.HaveOverFlow())
            Assert.True(last.JISU.Last().OverFlow)
            ' The edited hours are also written through to the unit's textbook record KYO.
            Assert.Equal(last.Jisuu, last.KYO.Jisuu)
            ' The box extends N_OVERFLOW past the last slot assigned to the unit.
            ' RightPosition(True) reports that same right edge.
            Assert.Equal(k.JISU.Last(Function(j) j.TAN Is last).X + N_OVERFLOW, last.Box.Right)
            Assert.Equal(last.Box.Right, k.RightPosition(True))
        End Using
    End Sub

    <Fact>
    Public Sub 月の単元と単元時数()
        Using f = TestEnv.OpenForm()
            Dim k = 国語()
            '4月の枠は全て最初の単元(40時間)
            Assert.Equal(CInt(clsGlobal.C_CL.L_JD_JISUU.GetTukiJisuu(1, 1, 4)), k.TangenJisuu(4))
            Assert.Equal({k.TANGEN(0)}, k.TangenInMonth(4).ToArray())
            ' August has no class days, so it holds no unit and zero hours.
            Assert.Empty(k.TangenInMonth(8))
            Assert.Equal(0, k.TangenJisuu(8))
        End Using
    End Sub

    <Fact>
    Public Sub 行事予定の休日は印付きで赤くなる()
        Using f = TestEnv.OpenForm()
            Dim y = N_KAMOKU(0).YOTEI(4)
            ' YoteiList rows are (flag, text) pairs: flag 1 marks a holiday line and 0 an ordinary
            ' event.
            Assert.Contains(y.YoteiList, Function(l) CInt(l(0)) = 1 AndAlso CStr(l(1)).Contains("昭和の日"))
            Assert.Contains(y.YoteiList, Function(l) CInt(l(0)) = 0 AndAlso CStr(l(1)).Contains("入学式"))
            ' GetHolidayPosition gives (start, length) pairs into Yotei. Single requires exactly
            ' one holiday in April.
            Dim p = y.GetHolidayPosition(True).Single()
            Assert.Equal("29日　昭和の日", y.Yotei.Substring(p(0), p(1)))
            '先頭行を飛ばすと上向きのマークが出る
            y.Offset = 1
            N_KAMOKU.CreateTangenImage()
            Assert.Contains(N_UPDOWN, Function(s) s.MONTH = 4 AndAlso s.Up)
        End Using
    End Sub

    <Fact>
    Public Sub 保存は何度しても同じ行になる()
        Using f = TestEnv.OpenForm()
            Dim tcn = clsGlobal.C_TCN
            Dim k = 国語()
            '並べ替えと削除
            Dim t0 = k.TANGEN(0)
            ' Moves the first unit to second place and the last unit into REMOVED, so the save has
            ' both a new order and a deletion to write.
            k.TANGEN.RemoveAt(0)
            k.TANGEN.Insert(1, t0)
            Dim r = k.TANGEN.Last()
            k.TANGEN.Remove(r)
            k.REMOVED.Add(r)
            Dim n = tcn.L_TC_KYOUKASHO_TANGEN.Count
            ' Joins every unit row and classification row into one string, so two saves can be
            ' compared field by field.
            Dim dump = Function() String.Join("|", tcn.L_TC_KYOUKASHO_TANGEN.Select(Function(d) $"{d.Nen},{d.SubjectSeqNo},{d.KyoukashoTangenCd},{d.BunkatuNo},{d.Jisuu},{d.SakujoFlg},{d.HyojiJun}")) &
                String.Join("|", tcn.L_TC_KYOKASHO_BUNRUI_KOMOKU.Select(Function(b) $"{b.Nen},{b.KyoukashoTangenCd},{b.BunruiId}"))
            N_KAMOKU.SaveData(tcn, clsGlobal.C_CL)
            Dim s1 = dump()
            ' A second save with no edits in between must give identical rows and no new rows.
            N_KAMOKU.SaveData(tcn, clsGlobal.C_CL)
            Assert.Equal(s1, dump())
            Assert.Equal(n, tcn.L_TC_KYOUKASHO_TANGEN.Count)
            ' t0 now sits second, hence display order 2. The removed unit is kept with deletion
            ' flag 1 rather than dropped.
            Assert.Equal(2, t0.KYO.HyojiJun)
            Assert.Equal(1, r.KYO.SakujoFlg)
            ' t0's textbook code with split number 0 must map to classification id 1 only.
            Assert.Equal({1}, tcn.L_TC_KYOKASHO_BUNRUI_KOMOKU.GetBunruiId(t0.KYO.KyoukashoTangenCd, 0).ToArray())
        End Using
    End Sub

End Class
