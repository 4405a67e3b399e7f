' Stand-in for the suite's PRJ_Syuuan screens (週案): a grade's subjects, the terms, the standard monthly hours.
' Plain dialogs that edit the data classes and write them to the store (G_DB) on OK.
Imports ComClass
Imports ComDB.DBGlobal
Imports ComShare
Imports ComTeacher

<Assembly: Runtime.CompilerServices.InternalsVisibleTo("PRJNenkanSido.Tests")>

Namespace PRJ_Syuuan

    Public Class F_WeekPlan
        Public Enum Enum起動モード
            週案
            年間指導計画
        End Enum
    End Class

    Friend Module 共通
        ''' <summary>G_DB の１トランザクションで書き込む（失敗は元に戻す）</summary>
        Public Sub 書込(act As Action)
            G_DB.Connect()
            Try
                G_DB.BeginTransaction()
                act()
                G_DB.Commit()
            Catch
                G_DB.RollBack()
                Throw
            Finally
                G_DB.DisConnect(True)
            End Try
        End Sub

        Public Function ボタン(s As String, x As Integer, y As Integer) As Button
            Return New Button With {.Text = s, .Location = New Point(x, y), .Size = New Size(100, 28)}
        End Function

        ''' <summary>OK で閉じる前に保存するダイアログにする</summary>
        Public Sub 準備(f As ComControl.ComHimaSubFormA, title As String, w As Integer, h As Integer)
            f.TitleString = title
            f.ClientSize = New Size(w, h)
            f.btnOK.DialogResult = DialogResult.None
        End Sub
    End Module

#Region "科目の登録"

    ''' <summary>学年の科目：科目マスタから追加、削除。OK で JD_MSUBJECT を保存</summary>
    Public Class F_KamokuGakutan
        Inherits ComControl.ComHimaSubFormA

        Public 起動モード As F_WeekPlan.Enum起動モード
        Public C_TCN As TCN
        Public C_CL As CL
        Public P_NEN As Integer
        Public P_年間指導計画 As Boolean

        Friend WithEvents lstKamoku As New ListBox With {.Location = New Point(12, 12), .Size = New Size(260, 280), .DisplayMember = "SubjectNm"}
        Friend WithEvents cmbMaster As New ComboBox With {.Location = New Point(284, 12), .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "SubjectNm"}
        Friend WithEvents btnAdd As Button = ボタン("追加", 284, 44)
        Friend WithEvents btnDel As Button = ボタン("削除", 284, 80)

        ' 編集中の学年の科目（下位科目も含む）
        Private _rows As List(Of JD_MSUBJECT)

        Public Sub New()
            準備(Me, "科目の登録", 500, 370)
            Controls.AddRange(New Control() {lstKamoku, cmbMaster, btnAdd, btnDel})
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            _rows = C_CL.L_JD_MSUBJECT.FindAll(Function(s) s.Nen = P_NEN)
            cmbMaster.Items.AddRange(C_CL.L_JD_MSUBJECT_MASTER.Where(Function(s) s.OyaSubjectCd = 0).ToArray)
            表示()
        End Sub

        Private Sub 表示()
            lstKamoku.Items.Clear()
            lstKamoku.Items.AddRange(_rows.Where(Function(s) s.OyaSubjectCd = 0).OrderBy(Function(s) s.SubjectSeqNo).ToArray)
        End Sub

        ''' <summary>マスタの科目（と下位科目）を学年の最後に加える</summary>
        Private Sub btnAdd_Click() Handles btnAdd.Click
            Dim M As JD_MSUBJECT = cmbMaster.SelectedItem
            If M Is Nothing Then Exit Sub
            Dim seq As Integer = _rows.Select(Function(s) s.SubjectSeqNo).DefaultIfEmpty(0).Max() + 1
            For Each S In C_CL.L_JD_MSUBJECT_MASTER.Where(Function(x) x Is M OrElse x.OyaSubjectCd = M.SubjectCd)
                _rows.Add(New JD_MSUBJECT With {.Nen = P_NEN, .SubjectCd = S.SubjectCd, .SubjectSeqNo = If(S Is M, seq, S.SubjectSeqNo),
                    .BaseFlg = S.BaseFlg, .SubjectNm = S.SubjectNm, .KeiHyojiFlg = S.KeiHyojiFlg, .OyaSubjectCd = S.OyaSubjectCd})
            Next
            表示()
        End Sub

        Private Sub btnDel_Click() Handles btnDel.Click
            Dim K As JD_MSUBJECT = lstKamoku.SelectedItem
            If K Is Nothing Then Exit Sub
            _rows.RemoveAll(Function(s) s Is K OrElse s.OyaSubjectCd = K.SubjectCd)
            表示()
        End Sub

        Private Sub btnOK_Click() Handles btnOK.Click
            C_CL.L_JD_MSUBJECT.RemoveAll(Function(s) s.Nen = P_NEN)
            C_CL.L_JD_MSUBJECT.AddRange(_rows)
            書込(AddressOf C_CL.L_JD_MSUBJECT.Save)
            DialogResult = DialogResult.OK
        End Sub
    End Class

#End Region

#Region "学期の設定"

    Public Class F_Gakki
        Inherits ComControl.ComHimaSubFormA

        Public Enum Enum起動モード
            週案
            年間指導計画
        End Enum

        Public 起動モード As Enum起動モード
        Public C_TCN As TCN
        Public C_CL As CL
        Public P_FX As ComTangen.FX

        Private _表示済 As Boolean
        Friend WithEvents rdb3 As New RadioButton With {.Text = "３学期制", .Location = New Point(12, 12), .AutoSize = True}
        Friend WithEvents rdb2 As New RadioButton With {.Text = "２学期制", .Location = New Point(130, 12), .AutoSize = True}
        Friend WithEvents grdGaki As New DataGridView With {.Location = New Point(12, 44), .Size = New Size(400, 130),
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}

        Public Sub New()
            準備(Me, "学期の設定", 424, 250)
            grdGaki.Columns.Add("Gaki", "学期")
            grdGaki.Columns.Add("FromDate", "開始日")
            grdGaki.Columns.Add("ToDate", "終了日")
            grdGaki.Columns(0).ReadOnly = True
            For Each c As DataGridViewColumn In grdGaki.Columns
                c.Width = 125
            Next
            Controls.AddRange(New Control() {rdb3, rdb2, grdGaki})
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Dim L = C_TCN.L_TC_PERIOD.LIST
            If L.Count > 0 AndAlso L(0).Gakisei = 2 Then rdb2.Checked = True Else rdb3.Checked = True
            表示(L)
            _表示済 = True
        End Sub

        Private Sub 表示(L As List(Of TC_PERIOD))
            grdGaki.Rows.Clear()
            For Each P In L
                grdGaki.Rows.Add(P.Gaki, P.FromDate.ToString("yyyy/MM/dd"), P.ToDate.ToString("yyyy/MM/dd"))
            Next
        End Sub

        ''' <summary>学期制を変えたら、年度の標準の期間を出す</summary>
        Private Sub rdb_CheckedChanged(sender As Object, e As EventArgs) Handles rdb3.CheckedChanged
            If Not _表示済 Then Exit Sub
            Dim Y As Integer = ComShare.GL.clsGlobal.G_Nendo
            Dim 区切り As Date() = If(rdb3.Checked, {New Date(Y, 4, 1), New Date(Y, 9, 1), New Date(Y + 1, 1, 1)},
                                                   {New Date(Y, 4, 1), New Date(Y, 10, 1)})
            Dim L As New List(Of TC_PERIOD)
            For i As Integer = 0 To 区切り.Length - 1
                Dim T As Date = If(i < 区切り.Length - 1, 区切り(i + 1), New Date(Y + 1, 4, 1)).AddDays(-1)
                L.Add(New TC_PERIOD With {.Gakisei = If(rdb3.Checked, 1, 2), .Gaki = i + 1, .FromDate = 区切り(i), .ToDate = T})
            Next
            表示(L)
        End Sub

        Private Sub btnOK_Click() Handles btnOK.Click
            Dim L As New List(Of TC_PERIOD)
            For Each r As DataGridViewRow In grdGaki.Rows
                ' 読めない日付の行があれば保存せずに戻る
                Dim F, T As Date
                If Not Date.TryParse(Convert.ToString(r.Cells(1).Value), F) OrElse Not Date.TryParse(Convert.ToString(r.Cells(2).Value), T) Then
                    MessageBox.Show(Me, r.Cells(0).Value & "学期の日付を読めません。", Text)
                    Exit Sub
                End If
                L.Add(New TC_PERIOD With {.Gakisei = If(rdb3.Checked, 1, 2), .Gaki = CInt(r.Cells(0).Value), .FromDate = F, .ToDate = T})
            Next
            書込(Sub() G_DB.Save("TC_PERIOD", L, Function(r) False))
            DialogResult = DialogResult.OK
        End Sub
    End Class

#End Region

#Region "標準時数の設定"

    ''' <summary>学年の科目×月の標準時数（JD_JISUU）</summary>
    Public Class F_TukiJisu
        Inherits ComControl.ComHimaSubFormA

        Public Enum Enum起動モード
            週案
            年間指導計画
        End Enum

        Public 起動モード As Enum起動モード
        Public C_TCN As TCN
        Public C_CL As CL
        Public 学年 As Integer

        Friend WithEvents grdJisu As New DataGridView With {.Location = New Point(12, 12), .Size = New Size(876, 330),
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}

        Public Sub New()
            準備(Me, "標準時数の設定", 900, 420)
            grdJisu.Columns.Add("Kamoku", "科目")
            grdJisu.Columns(0).ReadOnly = True
            For Each m In LIST_JD_JISUU.月順
                grdJisu.Columns.Add("M" & m, m & "月")
                grdJisu.Columns("M" & m).Width = 56
            Next
            Controls.Add(grdJisu)
        End Sub

        ''' <summary>計画の行と同じ科目（下位科目があればその下位科目）</summary>
        Private Function 科目() As List(Of JD_MSUBJECT)
            Dim L As New List(Of JD_MSUBJECT)
            For Each S In C_CL.L_JD_MSUBJECT.FindListByNen(学年)
                If S.GetSubKamokuCount = 0 Then L.Add(S) Else L.AddRange(S.SubKamoku)
            Next
            Return L
        End Function

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            For Each S In 科目()
                Dim seq = clsUtil.科目連番変換(S.SubjectCd, S.SubjectSeqNo, S.BaseFlg)
                Dim i = grdJisu.Rows.Add(S.SubjectNm)
                grdJisu.Rows(i).Tag = seq
                For Each m In LIST_JD_JISUU.月順
                    grdJisu.Rows(i).Cells("M" & m).Value = C_CL.L_JD_JISUU.GetTukiJisuu(学年, seq, m)
                Next
            Next
        End Sub

        Private Sub btnOK_Click() Handles btnOK.Click
            For Each r As DataGridViewRow In grdJisu.Rows
                Dim J = C_CL.L_JD_JISUU.FindData(学年, CInt(r.Tag))
                For Each m In LIST_JD_JISUU.月順
                    Dim v As Decimal
                    If Decimal.TryParse(Convert.ToString(r.Cells("M" & m).Value), v) Then J.SetTukiJisuu(m, v)
                Next
            Next
            書込(AddressOf C_CL.L_JD_JISUU.Save)
            DialogResult = DialogResult.OK
        End Sub
    End Class

#End Region

End Namespace
