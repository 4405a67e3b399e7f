Imports ComShare.GL
Imports ComClass
Imports ComDB.DBGlobal
Imports ComTeacher

''' <summary>
''' 前年度の読込：この学年の単元を前年度の単元に置き換える
''' </summary>
Public Class F_ReadZennendo
    Inherits ComControl.ComHimaSubFormA

#Region "フィールド"

    ''' <summary>
    ''' 表示前に設定すること
    ''' </summary>
    Public P_TCN As TCN
    Public P_CL As CL
    Public P_FX As ComTangen.FX

#End Region

#Region "処理"

    ''' <summary>
    ''' The dialog is built entirely in code as a fixed 521×200 client area holding one warning
    ''' label. btnOK is left without a dialog result, so the form stays open until btnOK_Click has
    ''' chosen the result itself.
    ''' </summary>
    Public Sub New()
        Me.ClientSize = New Size(521, 200)
        Me.Controls.Add(New Label With {.AutoSize = True, .Location = New Point(39, 40), .Font = New Font("メイリオ", 9.75!),
            .Text = "この学年の単元を前年度の単元に置き換えますか？" & vbCrLf & "今の単元は消えます。"})
        ' OK は処理のあとで閉じる
        btnOK.DialogResult = DialogResult.None
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Me.TitleString = "前年度の読込"
    End Sub

    ''' <summary>
    ''' OK：前年度(G_Nendo - 1)の学年 N_NEN の単元を読む。無ければ知らせて何もしない
    ''' </summary>
    Private Sub btnOK_Click() Handles btnOK.Click
        ' Rows for the previous year are read between Connect and DisConnect, and Finally closes
        ' the connection even if SelectNendo throws. Only rows whose Nen equals the current grade
        ' N_NEN are kept.
        Dim LST As New List(Of TC_KYOUKASHO_TANGEN)
        G_DB.Connect()
        Try
            For Each T As TC_KYOUKASHO_TANGEN In P_TCN.L_TC_KYOUKASHO_TANGEN.SelectNendo(G_DB, clsGlobal.G_Nendo - 1)
                If T.Nen = N_NEN Then LST.Add(T)
            Next
        Finally
            G_DB.DisConnect(True)
        End Try

        If LST.Count = 0 Then
            MessageBox.Show(Me, "前年度の単元がありません。", Me.Text)
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If

        ' The existing units are erased only after at least one row was found, so an empty
        ' previous year leaves the current plan untouched. The kept rows are then added in display
        ' order.
        F_InitTangen.単元消去(P_TCN)
        F_InitTangen.表示順に追加(P_TCN, P_FX, LST)
        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

End Class
