Imports System.IO
Imports ComShare.GL.clsGlobal
Imports ComDB.DBGlobal

''' <summary>
''' 保存(ProcExecute)：閉じる・学年変更で計画がデータファイルに入り、失敗は元に戻る
''' </summary>
Public Class SaveTests

    '単元が２つ以上ある最初の科目
    Private Shared Function Kamoku() As WK_KAMOKU
        Return N_KAMOKU.First(Function(k) k.SeqNo <> 0 AndAlso k.TANGEN.Count >= 2)
    End Function

    Private Shared Function 並び(k As WK_KAMOKU) As String()
        ' Name and hours per unit, in plan order, so one array comparison checks order and hours
        ' together.
        Return k.TANGEN.Select(Function(t) t.TangenNm & ":" & t.Jisuu).ToArray()
    End Function

    'データファイルの今年度の単元行(プログラムとは別の接続で読む)
    Private Shared Function ファイルの単元() As List(Of ComTeacher.TC_KYOUKASHO_TANGEN)
        Dim db As New ComLib.DB.clsDB
        ' A separate connection reads the file itself, so only data that was actually saved is
        ' seen.
        db.Connect(P_DataFile, True)
        Return db.Load(Of ComTeacher.TC_KYOUKASHO_TANGEN)("TC_KYOUKASHO_TANGEN").FindAll(Function(d) d.Nendo = G_Nendo)
    End Function

    <Fact>
    Public Sub 閉じると保存され起動し直すと戻る()
        Dim f = TestEnv.OpenForm()
        '閉じるのを取り消されたら画面はそのまま使える
        Dim 取消 As System.ComponentModel.CancelEventHandler = Sub(s, e) e.Cancel = True
        ' A handler that cancels closing keeps the form alive. It is removed so the later close
        ' can go through.
        AddHandler f.Closing, 取消
        f.btnClose.PerformClick()
        Assert.False(f.IsDisposed)
        RemoveHandler f.Closing, 取消
        Dim k = Kamoku(), a = k.TANGEN(0)
        '時数を増やし、先頭の単元を最後へ
        f.pnlSido.ChangeJisuu(a, 1)
        ' Index TANGEN.Count moves the unit to the end.
        f.pnlSido.MoveTangen(a, k.TANGEN.Count)
        Dim 期待 = 並び(k)
        f.btnClose.PerformClick()
        Assert.True(f.IsDisposed)

        '起動時と同じ手順で読み直す
        Setup()
        Using g As New F_NenkanSido
            g.Show()
            Application.DoEvents()
            ' The plan objects are rebuilt, so the subject is found again by code and SeqNo.
            Assert.Equal(期待, 並び(N_KAMOKU.First(Function(x) x.SubjectCd = k.SubjectCd AndAlso x.SeqNo = k.SeqNo)))
        End Using
    End Sub

    <Fact>
    Public Sub 学年を変えると前の学年が保存されその学年の計画になる()
        Using f = TestEnv.OpenForm()
            Dim t = Kamoku().TANGEN(0)
            f.pnlSido.ChangeJisuu(t, 1)
            Dim cd = t.KYO.KyoukashoTangenCd, j = t.Jisuu
            ' Changing the grade saves grade 1 first. The file must then hold the edited hours for
            ' split 0.
            f.cmbNen.SelectedValue = 2
            Assert.Equal(2, N_NEN)
            Assert.Equal(j, ファイルの単元().Single(Function(d) d.Nen = 1 AndAlso d.KyoukashoTangenCd = cd AndAlso d.BunkatuNo = 0).Jisuu)
            '計画は２年の科目と単元になる
            Dim subj = N_KAMOKU.Where(Function(k) k.SeqNo <> 0).ToList()
            Assert.NotEmpty(subj)
            Assert.All(subj, Sub(k) Assert.Equal(2, k.KMK.Nen))
            Assert.All(subj.SelectMany(Function(k) k.TANGEN), Sub(x) Assert.Equal(2, x.KYO.Nen))
            '戻すと編集が見える
            f.cmbNen.SelectedValue = 1
            ' Switching back reloads grade 1 and shows the saved edit.
            Assert.Equal(j, Kamoku().TANGEN(0).Jisuu)
        End Using
    End Sub

    <Fact>
    Public Sub 保存に失敗すると元に戻りデータファイルは変わらない()
        Using f = TestEnv.OpenForm()
            f.pnlSido.ChangeJisuu(Kamoku().TANGEN(0), 1)
            C_CL.L_JD_MSUBJECT.First(Function(s) s.Nen = 1).SubjectNm = "変更した科目"
            '科目コードの欠けた今年度1年の単元行：途中の DeleteData で変換に失敗する
            Dim tb = G_DB.DS.Tables("TC_KYOUKASHO_TANGEN")
            Dim n = tb.Select().Length
            Dim r = tb.NewRow()
            r("Nendo") = G_Nendo
            r("Nen") = 1
            tb.Rows.Add(r)
            ' Snapshot of the file bytes, to show that a failed save leaves it unchanged.
            Dim 前 = File.ReadAllBytes(P_DataFile)

            ' The exception escapes the click, and the form stays open.
            Assert.ThrowsAny(Of InvalidCastException)(Sub() f.btnClose.PerformClick())
            Assert.False(f.IsDisposed)
            Assert.Equal(前, File.ReadAllBytes(P_DataFile))
            '途中までの書き込み(科目の保存、単元の削除)も取り消されている
            Assert.Equal(n + 1, G_DB.DS.Tables("TC_KYOUKASHO_TANGEN").Select().Length)
            Assert.DoesNotContain(G_DB.DS.Tables("JD_MSUBJECT").Select(), Function(x) CStr(x("SubjectNm")) = "変更した科目")
        End Using
    End Sub

End Class
