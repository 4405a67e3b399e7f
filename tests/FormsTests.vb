Imports ComShare.GL.clsGlobal
Imports ComDB.DBGlobal

''' <summary>
''' 自前のダイアログ：初期値に戻す、前年度の読込、カテゴリーの設定
''' </summary>
Public Class FormsTests

    ' 確認にはいつも「はい」と答え、聞かれた文を残す
    Private Class BunruiDlg
        Inherits F_BunruiKomoku
        ''' <summary>
        ''' The tests count entries here: one after the blank-name add, and two once the delete has
        ''' also asked.
        ''' </summary>
        Public 質問 As New List(Of String)
        Protected Overrides Function Msg(s As String, b As MessageBoxButtons) As DialogResult
            質問.Add(s)
            Return DialogResult.Yes
        End Function
    End Class

    ' 表示して OK を押す(人の代わり)
    Private Function OK押下(dlg As ComControl.ComHimaSubFormA) As DialogResult
        ' Showing the form first raises Load, so the dialog fills itself. Button.PerformClick
        ' raises Click only when the button can be selected, which needs a visible form.
        dlg.Show()
        Application.DoEvents()
        dlg.btnOK.PerformClick()
        ' The result is read before Dispose. A handler that stops early leaves it short of OK, so
        ' the callers' Assert.Equal(OK) fails whenever the save did not run.
        Dim r = dlg.DialogResult
        dlg.Dispose()
        Return r
    End Function

    Private Function 単元名(k As WK_KAMOKU) As String()
        Return k.TANGEN.Select(Function(t) t.TangenNm).ToArray()
    End Function

    <Fact>
    Public Sub 初期値に戻すと教科書の単元が戻る()
        Dim f = TestEnv.OpenForm()
        ' At least two units are needed, so that after the first is removed a TANGEN(0) still
        ' exists to rename.
        Dim k = N_KAMOKU.First(Function(x) x.TANGEN.Count > 1)
        Dim 元 = 単元名(k)
        ' 単元を１つ消し、名前を変える
        k.REMOVED.Add(k.TANGEN(0))
        k.TANGEN.RemoveAt(0)
        k.TANGEN(0).TangenNm = "変更した単元"
        ' The removal and the rename are saved so that the restore dialog has changed stored data
        ' to undo.
        N_KAMOKU.SaveData(C_TCN, C_CL)

        Using dlg As New F_InitTangen With {.P_TCN = C_TCN, .P_CL = C_CL, .P_FX = f.pnlSido.P_FX}
            Assert.Equal(DialogResult.OK, OK押下(dlg))
        End Using
        ' Reinitialising reloads N_KAMOKU, so the old k is stale. The subject is found again by
        ' SubjectCd and SeqNo before comparing.
        f.pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.学年変更)

        k = N_KAMOKU.First(Function(x) x.SubjectCd = k.SubjectCd AndAlso x.SeqNo = k.SeqNo)
        Assert.Equal(元, 単元名(k))
        Assert.Empty(k.REMOVED)
        f.Close()
    End Sub

    <Fact>
    Public Sub 前年度の単元を読み込む()
        Dim f = TestEnv.OpenForm()
        Dim 前年度 = C_TCN.L_TC_KYOUKASHO_TANGEN.SelectNendo(G_DB, G_Nendo - 1).FindAll(Function(t) t.Nen = N_NEN)
        ' Without earlier-year units, the name comparison below would pass on two empty lists.
        Assert.NotEmpty(前年度)

        Using dlg As New F_ReadZennendo With {.P_TCN = C_TCN, .P_CL = C_CL, .P_FX = f.pnlSido.P_FX}
            Assert.Equal(DialogResult.OK, OK押下(dlg))
        End Using
        f.pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.学年変更)

        ' Units are taken from both TANGEN and REMOVED so that none read in is missed. Names are
        ' compared sorted, so order does not matter.
        Dim 読込 = N_KAMOKU.SelectMany(Function(k) k.TANGEN.Concat(k.REMOVED)).Select(Function(t) t.KYO).ToList()
        Assert.Equal(前年度.Select(Function(t) t.TangenNm).OrderBy(Function(s) s), 読込.Select(Function(t) t.TangenNm).OrderBy(Function(s) s))
        Assert.All(読込, Sub(t) Assert.Equal(G_Nendo, t.Nendo))
        f.Close()
    End Sub

    <Fact>
    Public Sub カテゴリーの削除で全学年の単元から外れ空の名前は断られる()
        Dim f = TestEnv.OpenForm()
        ' 他の学年の単元にも付いている分類(IDの一番大きいもの)
        Dim B = C_TCN.L_TC_BUNRUI_KOMOKU.OrderBy(Function(x) x.BunruiId).Last(Function(x) N_KAMOKU.HaveBunrui(x.BunruiId) AndAlso
            C_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.Exists(Function(l) l.Nen <> N_NEN AndAlso l.BunruiId = x.BunruiId))
        Dim 件数 = C_TCN.L_TC_BUNRUI_KOMOKU.Count

        Using dlg As New BunruiDlg With {.P_TCN = C_TCN}
            dlg.Show()
            ' 空の名前は加えない
            dlg.txtName.Text = "  "
            dlg.btnAdd.PerformClick()
            Assert.Equal(件数, dlg.lstBunrui.Items.Count)
            Assert.Single(dlg.質問)
            ' 使われている分類を消す(確認される)
            dlg.lstBunrui.SelectedIndex = C_TCN.L_TC_BUNRUI_KOMOKU.IndexOf(B)
            dlg.btnDelete.PerformClick()
            Assert.Equal(2, dlg.質問.Count)
            Assert.Equal(DialogResult.OK, OK押下(dlg))
        End Using

        Assert.False(N_KAMOKU.HaveBunrui(B.BunruiId))
        Assert.DoesNotContain(B, C_TCN.L_TC_BUNRUI_KOMOKU)
        Assert.DoesNotContain(C_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU, Function(x) x.BunruiId = B.BunruiId)
        ' 保存の前に新しい分類を加える
        Using dlg As New BunruiDlg With {.P_TCN = C_TCN}
            dlg.Show()
            dlg.txtName.Text = "Reading"
            dlg.btnAdd.PerformClick()
            Assert.Equal(DialogResult.OK, OK押下(dlg))
        End Using
        ' The new category is taken as the last one in the list.
        Dim 新 = C_TCN.L_TC_BUNRUI_KOMOKU.Last()
        ' 閉じて保存すると、データファイルにもどの学年の結び付きも残らず、新しい分類はどの単元にも付かない
        f.btnClose.PerformClick()
        Dim db As New ComLib.DB.clsDB
        db.Connect(P_DataFile, True)
        Dim 結び付き = db.Load(Of ComTeacher.TC_KYOKASHO_BUNRUI_KOMOKU)("TC_KYOKASHO_BUNRUI_KOMOKU")
        Assert.DoesNotContain(結び付き, Function(x) x.BunruiId = B.BunruiId OrElse x.BunruiId = 新.BunruiId)
        Assert.Contains(db.Load(Of ComTeacher.TC_BUNRUI_KOMOKU)("TC_BUNRUI_KOMOKU"), Function(x) x.BunruiId = 新.BunruiId AndAlso x.BunruiNm = "Reading")
    End Sub

End Class
