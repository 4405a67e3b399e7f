Imports ComShare.GL.clsGlobal
Imports ComDB.DBGlobal

''' <summary>
''' 設定のボタン(スイートのダイアログ)と起動時の取込：閉じると計画が作り直される
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' Holds an exception raised on the timer tick, so 押す can rethrow it on the test's thread.
    ''' </summary>
    Private _err As Exception
    Private _tm As Timer

    ' 開いたダイアログ T に人の代わりに答える：１つ変更して OK
    Private Sub 答える(Of T As ComControl.ComHimaSubFormA)(変更 As Action(Of T))
        ' Polls every 50 ms because the button opens a modal dialog, and PerformClick does not
        ' return until that dialog closes.
        _tm = New Timer With {.Interval = 50}
        AddHandler _tm.Tick,
            Sub()
                Dim d = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                ' Waits until the dialog exists and is visible before answering.
                If d Is Nothing OrElse Not d.Visible Then Return
                ' Stops first so the dialog is answered only once.
                _tm.Stop()
                Try
                    変更(d)
                    d.btnOK.PerformClick()
                Catch ex As Exception
                    ' Closes the dialog on error so the modal call returns instead of hanging.
                    _err = ex
                    d.Close()
                End Try
            End Sub
        _tm.Start()
    End Sub

    ' ボタンを押す(ダイアログは 答える が閉じる)
    Private Sub 押す(b As ComControl.ComHimaButton)
        b.PerformClick()
        ' The dialog has closed by now, so the timer is no longer needed.
        _tm.Dispose()
        If _err IsNot Nothing Then Throw _err
    End Sub

    Private Shared Function 枠(k As WK_KAMOKU) As IEnumerable(Of WK_JISUU)
        ' Overflow slots are left out; only slots within the year count.
        Return k.JISU.Where(Function(j) Not j.OverFlow)
    End Function

    <Fact>
    Public Sub 科目を加えると計画に行が出る()
        Using f = TestEnv.OpenForm()
            Assert.DoesNotContain(N_KAMOKU, Function(k) k.KamokuNm = "音楽")
            答える(Of PRJ_Syuuan.F_KamokuGakutan)(
                Sub(d)
                    d.cmbMaster.SelectedItem = d.cmbMaster.Items.Cast(Of ComClass.JD_MSUBJECT).First(Function(s) s.SubjectNm = "音楽")
                    d.btnAdd.PerformClick()
                End Sub)
            押す(f.btnKamoku)
            ' The added subject appears in the rebuilt plan with code 6.
            Assert.Contains(N_KAMOKU, Function(k) k.KamokuNm = "音楽" AndAlso k.SubjectCd = 6)
        End Using
    End Sub

    <Fact>
    Public Sub 休日の行事を加えると赤の行と授業日数に出る()
        Using f = TestEnv.OpenForm()
            Dim 日 As New Date(G_Nendo, 6, 15)
            Dim 日数 = N_MONTH(6).DAYS
            答える(Of PRJ_Gyoujiyotei.F_Gyoujiyotei)(Sub(d) d.grdYotei.Rows.Add(日.ToString("yyyy/MM/dd"), "臨時休業", True, "123456"))
            押す(f.btnGyojiYotei)
            Assert.True(f.Visible)
            ' A holiday on that date removes one class day from June.
            Assert.Equal(日数 - 1, N_MONTH(6).DAYS)
            Assert.Contains(N_KAMOKU(0).YOTEI(6).YoteiList, Function(l) CInt(l(0)) = 1 AndAlso CStr(l(1)).Contains("臨時休業"))
        End Using
    End Sub

    <Fact>
    Public Sub 学期を変えると授業日数と枠の学期が変わる()
        Using f = TestEnv.OpenForm()
            ' Precondition: under three terms, some slots belong to term 3.
            Assert.Contains(N_KAMOKU.Skip(1).SelectMany(AddressOf 枠), Function(j) j.GAKI = 3)
            Dim X9 = N_MONTH(9).X
            '２学期制にして、前期を 4/6～7/31、後期を 9/1～ とする
            答える(Of PRJ_Syuuan.F_Gakki)(
                Sub(d)
                    d.rdb2.Checked = True
                    d.grdGaki.Rows(0).Cells(1).Value = New Date(G_Nendo, 4, 6).ToString("yyyy/MM/dd")
                    d.grdGaki.Rows(0).Cells(2).Value = New Date(G_Nendo, 7, 31).ToString("yyyy/MM/dd")
                    d.grdGaki.Rows(1).Cells(1).Value = New Date(G_Nendo, 9, 1).ToString("yyyy/MM/dd")
                End Sub)
            押す(f.btnGakkiSet)
            '7月は 7/31 までの平日 23 日に広がり、後ろの月がずれる
            Assert.Equal(23, N_MONTH(7).DAYS)
            ' September's X moves by 9 × N_DAYW, matching July's growth from 14 to 23 days.
            Assert.Equal(X9 + 9 * N_DAYW, N_MONTH(9).X)
            Assert.Equal(0, N_MONTH(8).W)
            '4～7月が前期、9～3月が後期
            Assert.All(N_KAMOKU.Skip(1).SelectMany(AddressOf 枠).Where(Function(j) j.MONTH <> 8), Sub(j) Assert.Equal(If(j.MONTH >= 4 AndAlso j.MONTH <= 7, 1, 2), j.GAKI))
        End Using
    End Sub

    <Fact>
    Public Sub 月の標準時数を変えると枠の数が変わる()
        Using f = TestEnv.OpenForm()
            Dim k = N_KAMOKU(1)
            ' The key matches the grid row's Tag, to find this subject's row.
            Dim seq = ComShare.clsUtil.科目連番変換(k.SubjectCd, k.SeqNo, k.BaseFlg)
            Assert.NotEqual(7, 枠(k).Count(Function(j) j.MONTH = 5))
            答える(Of PRJ_Syuuan.F_TukiJisu)(Sub(d) d.grdJisu.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Tag) = seq).Cells("M5").Value = "7")
            押す(f.btnTukiJisuu)
            ' The plan is rebuilt after the dialog closes, so the subject is looked up again.
            k = N_KAMOKU.First(Function(x) x.SubjectCd = k.SubjectCd AndAlso x.SeqNo = k.SeqNo)
            Assert.Equal(7, 枠(k).Count(Function(j) j.MONTH = 5))
        End Using
    End Sub

End Class
