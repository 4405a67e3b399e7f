' Drives the annual teaching plan screen. At startup it builds the shared _FX object, seeds
' textbook unit data when the list is empty, and wires pnlSido to the form's scrollbars, colour
' combo, timer and radio button before initializing it. Most buttons that open sub-dialogs first
' call N_KAMOKU.SaveData so in-memory edits reach C_TCN and C_CL. Afterwards they re-read what the
' dialog may have changed and re-initialize the panel. Closing and grade switching both save
' through ProcExecute, which writes all lists in one transaction and then reloads them.
Imports ComShare
Imports ComShare.GL.clsGlobal
Imports ComDB.DBGlobal
Imports ComTeacher

Public Class F_NenkanSido
    '-------------------------------------------------------------------
    '　起動時の処理
    '-------------------------------------------------------------------
    Protected Overrides Sub ModuleInitialize()


        ' A separate clsDB, connected to P_FixPass with False, exists only to construct _FX and is
        ' disconnected straight after; G_DB is not involved.
        Dim dbX As New ComLib.DB.clsDB
        dbX.Connect(ComShare.GL.Path.P_FixPass, False)
        _FX = New ComTangen.FX(dbX, ComShare.CS.clsCst.メニューNO.年間指導計画)
        dbX.DisConnect(True)

        '前年度から単元データを作成する
        If C_TCN.L_TC_KYOUKASHO_TANGEN.Count = 0 Then
            '無かった場合
            G_DB.Connect()
            ' The import and its commit share one transaction: an exception rolls back and is
            ' rethrown, and Finally disconnects G_DB in every case.
            Try
                G_DB.BeginTransaction()
                PRJ_Syuuan.CLS_Syuuan.FixImportToZenko(G_DB, _FX, C_TCN, C_CL)

                G_DB.Commit()

                ' ProcNew runs only after the import has been committed.
                C_TCN.ProcNew(CS.clsCst.メニューNO.年間指導計画, G_DB, G_SY, G_TC, "ZENKO", 0, False, False)

            Catch ex As Exception
                G_DB.RollBack()
                Throw
            Finally
                G_DB.DisConnect(True)
            End Try
        End If

        ' Startup always opens on grade 1: N_NEN, the print settings and the colour combo all use
        ' 1 until OnPostNenChanged takes the value from cmbNen.
        N_NEN = 1
        _印刷情報 = G_TC.L_TC_PRINT_DEFAULT.年間指導計画印刷情報(G_TC, 1)

        Call cmbColor.Initialize(G_SY, C_TCN, 1, True)
        ' The panel gets its data containers, _FX and control references before Initialize, so
        ' these assignments must stay above that call.
        pnlSido.P_TCN = C_TCN
        pnlSido.P_CL = C_CL
        pnlSido.P_FX = _FX
        pnlSido.P_HS = horScroll
        pnlSido.P_VS = verScroll
        pnlSido.P_CB = cmbColor
        pnlSido.P_T1 = Timer1
        pnlSido.P_CR = rdbColor1

        P_C1 = chkJisuu
        pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.起動時)

        ' With the flag False, both buttons are hidden, so the panel's DebugX routine and the
        ' F_ReadZennendo dialog can be reached only when the flag is True.
        If G_ちょこざい = False Then
            ComButton1.Visible = False
            Button1.Visible = False
        End If
    End Sub

#Region "フィールド"

    Private _FX As ComTangen.FX


#End Region


#Region "プロパティ"

#End Region


#Region "処理"

    ''' <summary>
    ''' Cleanup runs only when no handler has cancelled the close.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        ' The base handler runs first, so any handler can set e.Cancel before the Cleanup decision
        ' is made.
        MyBase.OnClosing(e)
        If Not e.Cancel Then pnlSido.Cleanup()
    End Sub

    Private Sub btnZoomUp_Click() Handles btnZoomUp.Click
        Me.Cursor = Cursors.WaitCursor
        pnlSido.ZoomUp()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnZoomDown_Click() Handles btnZoomDown.Click
        Me.Cursor = Cursors.WaitCursor
        pnlSido.ZoomDown()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnKamoku_Click() Handles btnKamoku.Click
        ' Saving first lets the dialog see current edits; the panel is rebuilt only when the
        ' dialog returns OK.
        N_KAMOKU.SaveData(C_TCN, C_CL)
        Using dlg As New PRJ_Syuuan.F_KamokuGakutan
            dlg.起動モード = PRJ_Syuuan.F_WeekPlan.Enum起動モード.年間指導計画
            dlg.C_TCN = C_TCN
            dlg.C_CL = C_CL
            dlg.P_NEN = N_NEN
            dlg.P_年間指導計画 = True
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.起動時)
            End If
        End Using
    End Sub

    Private Sub btnBunrui_Click(sender As Object, e As EventArgs) Handles btnBunrui.Click
        Using dlg As New F_BunruiKomoku()
            dlg.P_TCN = C_TCN
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                '分類の変更されているかも知れない
                If rdbColor1.Checked Then
                    cmbColor.Reset(G_SY, C_TCN)
                End If
                pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.分類項目変更)
            End If
        End Using
    End Sub

    Private Sub btnGyojiYotei_Click() Handles btnGyojiYotei.Click
        N_KAMOKU.SaveData(C_TCN, C_CL)
        ' The form stays hidden while the dialog is modal and is shown again after the reload and
        ' panel rebuild.
        Me.Hide()
        Using dlg As New PRJ_Gyoujiyotei.F_Gyoujiyotei
            dlg.execMode = 1
            dlg.ShowDialog(Me)

            Call G_DB.Connect()
            Try
                ' The whole schedule list is replaced with a fresh LIST_TC_YOTEI, whatever the
                ' dialog result.
                G_TC.L_TC_YOTEI = New LIST_TC_YOTEI(G_DB, "ZENKO")
            Catch ex As Exception
                Throw

            Finally
                Call G_DB.DisConnect(True)
            End Try
            pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.起動時)
        End Using
        Me.Show()
    End Sub

    Private Sub btnGaki_Click() Handles btnGakkiSet.Click
        N_KAMOKU.SaveData(C_TCN, C_CL)
        Me.Hide()
        Using dlg As New PRJ_Syuuan.F_Gakki
            dlg.起動モード = PRJ_Syuuan.F_Gakki.Enum起動モード.年間指導計画
            dlg.C_TCN = C_TCN
            dlg.C_CL = C_CL
            dlg.P_FX = _FX
            dlg.ShowDialog(Me)

            Call G_DB.Connect()
            Try
                ' Both period lists are re-read whether or not the dialog changed anything.
                C_TCN.L_TC_PERIOD.Reload("ZENKO")
                C_TCN.L_TC_PERIOD_WEEK.ReSelectList(G_DB, "ZENKO")
            Catch ex As Exception
                Throw

            Finally
                Call G_DB.DisConnect(True)
            End Try
            pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.起動時)
        End Using
        Me.Show()
    End Sub

    Private Sub btnTukiJisuu_CLick() Handles btnTukiJisuu.Click
        N_KAMOKU.SaveData(C_TCN, C_CL)
        Me.Hide()
        Using dlg As New PRJ_Syuuan.F_TukiJisu
            dlg.起動モード = PRJ_Syuuan.F_TukiJisu.Enum起動モード.年間指導計画
            dlg.C_TCN = C_TCN
            dlg.C_CL = C_CL
            dlg.学年 = N_NEN
            dlg.ShowDialog(Me)

            ' Unlike the other handlers, this one keeps G_DB connected while pnlSido.Initialize
            ' runs.
            Call G_DB.Connect()

            pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.起動時)
            Call G_DB.DisConnect(True)
        End Using
        Me.Show()
    End Sub

    Private Sub btnInit_Click() Handles btnInit.Click
        N_KAMOKU.SaveData(C_TCN, C_CL)
        Using dlg As New F_InitTangen
            dlg.P_TCN = C_TCN
            dlg.P_CL = C_CL
            dlg.P_FX = _FX
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' OK re-initializes with the 学年変更 kind, the same kind Button1 uses.
                pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.学年変更)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' ProcExecute returns True only when the commit and the reloads finish; a failure is rethrown,
    ''' not returned as False.
    ''' </summary>
    Protected Overrides Function OnCloseButton() As Boolean
        Return ProcExecute()
    End Function

    Protected Overrides Function OnPreNenChanged() As Boolean
        Return ProcExecute()
    End Function


    Protected Overrides Sub OnPostNenChanged()
        MyBase.OnPostNenChanged()
        ' The print settings are re-read for the new grade so the print and Excel dialogs get
        ' matching data.
        _印刷情報 = G_TC.L_TC_PRINT_DEFAULT.年間指導計画印刷情報(G_TC, Me.cmbNen.SelectedValue)
        Call cmbColor.Initialize(G_SY, C_TCN, Me.cmbNen.SelectedValue, rdbColor1.Checked)
        pnlSido.GakunenChanged(Me.cmbNen.SelectedValue)
    End Sub

    Private Sub chkJisuu_CheckedChanged() Handles chkJisuu.CheckedChanged
        ' The same check box was handed to the base as P_C1, and each toggle rebuilds the panel
        ' with the 時数表示 kind.
        pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.時数表示)
    End Sub

    Private Sub rdbColor_CheckedChanged() Handles rdbColor1.CheckedChanged
        ' The guard skips the combo rebuild while C_TCN is still Nothing.
        If C_TCN Is Nothing Then Exit Sub
        Call cmbColor.Initialize(G_SY, C_TCN, Me.cmbNen.SelectedValue, rdbColor1.Checked)
    End Sub

    Protected Overrides Sub ProcSearch(Reason As ComControl.ComHimaFormB.画面表示理由, ParamArray params() As Object)

    End Sub
#End Region


    Private _印刷情報 As TC_年間指導計画印刷情報

    Protected Overrides Sub OnPrintButton()
        Using dlg As New F_Print
            dlg.P_SY = G_SY
            dlg.P_TCN = C_TCN
            dlg.P_CL = C_CL
            dlg.P_印刷情報 = _印刷情報
            dlg.ShowDialog(Me)
        End Using
    End Sub

    Protected Overrides Sub OnExcelButton()
        Using dlg As New F_Print
            ' This is the same dialog used for printing, given an ExcelUtility and P_PRINT False.
            dlg.P_XLSX = New ExcelUtility
            dlg.P_SY = G_SY
            dlg.P_TCN = C_TCN
            dlg.P_CL = C_CL
            dlg.P_PRINT = False
            dlg.P_印刷情報 = _印刷情報
            dlg.ShowDialog(Me)
        End Using
    End Sub

    Private Sub OutputPanelMonth()
        Dim xls As ExcelUtility = XlsCreator1
        xls = Nothing
    End Sub

    Private Function ProcExecute() As Boolean
        Dim bRet As Boolean
        G_DB.Connect()
        Try
            G_DB.BeginTransaction()
            ' Every write from here to L_TC_BUNRUI_KOMOKU shares one transaction, so a failure at
            ' any step rolls all of them back and is rethrown.
            _印刷情報.Update(G_DB)

            '指導計画で更新されたマスタを保存する
            C_CL.L_JD_MSUBJECT.Save()

            '指導計画マスタ
            C_CL.L_JD_MSUBJECT_MASTER.Save()

            '項目が削除されていると時数が不整合になるので整理する。
            C_CL.CleanupJisuu(N_NEN)

            '指導時数の正式な保存先
            C_CL.L_JD_JISUU.Save()

            '教科書単元の発行条件指示情報
            C_TCN.L_TC_KYOUKASHO_TANGEN.ClearByNen(N_NEN)

            '分類項目データの削除
            C_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.ClearByNen(N_NEN)
            C_TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.ClearByNen(N_NEN)

            '一度教科書単元を削除してから書き込む
            For Each k In N_KAMOKU
                ' Subjects with SeqNo 0 are skipped. For the others, 科目連番変換 turns SubjectCd, SeqNo
                ' and BaseFlg into the subject number used to delete this grade's rows, and
                ' SaveData then writes the subject's data back into C_TCN and C_CL before
                ' InsertAll.
                If k.SeqNo <> 0 Then
                    Dim nSubjectNo = clsUtil.科目連番変換(k.SubjectCd, k.SeqNo, k.BaseFlg)
                    C_TCN.L_TC_KYOUKASHO_TANGEN.DeleteData(G_DB, "ZENKO", N_NEN, k.SubjectCd, nSubjectNo)
                    k.SaveData(C_TCN, C_CL)
                End If
            Next
            ' This grade-wide delete follows the per-subject deletes and precedes the InsertAll
            ' calls for the same grade.
            C_TCN.L_TC_KYOUKASHO_TANGEN.DeleteData(G_DB, "ZENKO", N_NEN)

            '教科書単元の保存
            C_TCN.L_TC_KYOUKASHO_TANGEN.InsertAll(G_DB, "ZENKO", N_NEN)
            ' The category and content item lists are written with String.Empty as the final
            ' argument, after both were cleared for N_NEN earlier in the transaction.
            C_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.InsertAll(G_DB, "ZENKO", N_NEN, String.Empty)
            C_TCN.L_TC_KYOKASHO_DOTOKU_NAIYO_KOMOKU.InsertAll(G_DB, "ZENKO", N_NEN, String.Empty)

            C_TCN.L_TC_BUNRUI_KOMOKU.Update(G_DB, "ZENKO")

            G_DB.Commit()
            '再選択する
            C_TCN.L_TC_KYOUKASHO_TANGEN.Reload(G_DB, "ZENKO", String.Empty)
            C_CL.LoadData("ZENKO", String.Empty, CS.clsCst.メニューNO.年間指導計画)
            G_TC.L_TC_PRINT_DEFAULT.Reload(G_DB)


            bRet = True
        Catch ex As Exception
            G_DB.RollBack()
            Throw
        Finally
            G_DB.DisConnect(True)
        End Try
        Return bRet

    End Function

    Private Function SetTC_PRINT_DEFAULT() As TC_PRINT_DEFAULT
        ' The print default is looked up by the form's Name.
        Return G_TC.L_TC_PRINT_DEFAULT.FindData(Me.Name)
    End Function


    Private Sub ComButton1_Click(sender As Object, e As EventArgs) Handles ComButton1.Click
        pnlSido.DebugX()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' This handler runs only when the button is visible, which ModuleInitialize allows only
        ' while G_ちょこざい is True.
        Using dlg As New F_ReadZennendo
            dlg.P_TCN = C_TCN
            dlg.P_CL = C_CL
            dlg.P_FX = _FX
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                pnlSido.Initialize(NenkanSidoBase.Enum初期化種類.学年変更)
            End If
        End Using
    End Sub

End Class
