Imports ComShare.GL
Imports ComDB.DBGlobal
Imports ComTeacher

''' <summary>
''' カテゴリー(分類項目)の設定：追加・名前変更・削除
''' </summary>
Public Class F_BunruiKomoku
    Inherits ComControl.ComHimaSubFormA

#Region "フィールド"

    ''' <summary>
    ''' 表示前に設定すること(OK の時だけ書き換える)
    ''' </summary>
    Public P_TCN As TCN

    ''' <summary>
    ''' Each item is a 行. The order of the items when OK is pressed becomes the display order
    ''' (HyojiJun 1, 2, 3, …) written back into P_TCN.
    ''' </summary>
    Friend WithEvents lstBunrui As New ListBox With {.Location = New Point(12, 12), .Size = New Size(300, 240)}
    Friend WithEvents txtName As New TextBox With {.Location = New Point(324, 12), .Width = 185}
    Friend WithEvents btnAdd As New Button With {.Text = "追加", .Location = New Point(324, 48), .Size = New Size(185, 30)}
    Friend WithEvents btnRename As New Button With {.Text = "名前変更", .Location = New Point(324, 84), .Size = New Size(185, 30)}
    Friend WithEvents btnDelete As New Button With {.Text = "削除", .Location = New Point(324, 120), .Size = New Size(185, 30)}

    '削除した分類のID(OK で単元から外す)
    Private _削除 As New List(Of Integer)

    '一覧の１行(元の行と編集中の名前)
    Private Class 行
        ''' <summary>
        ''' For rows added in this dialog, this is a new record with only BunruiId set. Edited names
        ''' stay in Nm and are copied into BunruiNm only in btnOK_Click, so cancelling leaves the
        ''' records' names as they were.
        ''' </summary>
        Public KOMOKU As TC_BUNRUI_KOMOKU
        Public Nm As String
        ''' <summary>
        ''' The ListBox shows each item through ToString, so the visible text is the edited name,
        ''' not BunruiNm.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Nm
        End Function
    End Class

#End Region

#Region "処理"

    Public Sub New()
        Me.ClientSize = New Size(521, 330)
        ' The OK button's DialogResult is cleared below. btnOK_Click therefore sets DialogResult
        ' itself, and only after the deletions and the list have been applied.
        Me.Controls.AddRange(New Control() {lstBunrui, txtName, btnAdd, btnRename, btnDelete})
        ' OK は処理のあとで閉じる
        btnOK.DialogResult = DialogResult.None
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Me.TitleString = "カテゴリーの設定"
        ' P_TCN must be set before the form is shown. The list starts in the stored order of
        ' L_TC_BUNRUI_KOMOKU.
        For Each B As TC_BUNRUI_KOMOKU In P_TCN.L_TC_BUNRUI_KOMOKU
            lstBunrui.Items.Add(New 行 With {.KOMOKU = B, .Nm = B.BunruiNm})
        Next
    End Sub

    Private Sub lstBunrui_SelectedIndexChanged() Handles lstBunrui.SelectedIndexChanged
        ' Copies the selected row's current name into the text box, so Rename starts from it.
        ' Adding a row also lands here, because selecting the new index fires this event.
        If lstBunrui.SelectedItem IsNot Nothing Then txtName.Text = CType(lstBunrui.SelectedItem, 行).Nm
    End Sub

    '名前が空なら断る
    Private Function 名前() As String
        ' A name of only spaces trims to "" and counts as empty. The message is shown here, and
        ' the "" result tells each caller to stop.
        Dim s As String = txtName.Text.Trim()
        If s = "" Then Msg("名前を入力してください。", MessageBoxButtons.OK)
        Return s
    End Function

    Private Sub btnAdd_Click() Handles btnAdd.Click
        Dim s As String = 名前()
        If s = "" Then Exit Sub
        ' 新しいID：保存済みの最大と編集中の最大の大きい方の次
        ' (保存前に消した分類のIDは、他の学年の結び付きがまだデータに残るので使わない)
        G_DB.Connect()
        ' The Finally block runs DisConnect even if NewId throws. The loop below then raises the
        ' id past every row still in the list. For example, NewId giving 5 while the list holds
        ' ids 3 and 7 yields max(5, 4, 8) = 8.
        Dim id As Integer
        Try
            id = P_TCN.L_TC_BUNRUI_KOMOKU.NewId(G_DB)
        Finally
            G_DB.DisConnect(True)
        End Try
        For Each R As 行 In lstBunrui.Items
            id = Math.Max(id, R.KOMOKU.BunruiId + 1)
        Next
        ' Items.Add returns the new row's index. Selecting that index puts the new row in view and
        ' fills the text box through SelectedIndexChanged.
        lstBunrui.SelectedIndex = lstBunrui.Items.Add(New 行 With {.KOMOKU = New TC_BUNRUI_KOMOKU With {.BunruiId = id}, .Nm = s})
    End Sub

    Private Sub btnRename_Click() Handles btnRename.Click
        Dim i As Integer = lstBunrui.SelectedIndex
        If i < 0 Then Exit Sub
        Dim s As String = 名前()
        If s = "" Then Exit Sub
        ' Only Nm changes. P_TCN is not touched until OK.
        Dim R As 行 = lstBunrui.Items(i)
        R.Nm = s
        ' Writing the same object back into Items(i) makes the ListBox re-read ToString. Changing
        ' Nm alone would leave the old text on screen.
        lstBunrui.Items(i) = R
    End Sub

    Private Sub btnDelete_Click() Handles btnDelete.Click
        Dim R As 行 = lstBunrui.SelectedItem
        ' Categories not used by any unit are removed without a prompt. Removal from units is
        ' deferred to OK, so cancelling the dialog discards it.
        If R Is Nothing Then Exit Sub
        ' 単元で使われていれば確認する
        If N_KAMOKU.HaveBunrui(R.KOMOKU.BunruiId) AndAlso
            Msg("「" & R.Nm & "」は単元に使われています。" & vbCrLf & "削除して単元から外しますか？", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        _削除.Add(R.KOMOKU.BunruiId)
        lstBunrui.Items.Remove(R)
        txtName.Text = ""
    End Sub

    ''' <summary>
    ''' OK：削除した分類を全学年の単元から外し、一覧を P_TCN に戻す(保存は ProcExecute)
    ''' </summary>
    Private Sub btnOK_Click() Handles btnOK.Click
        ' Runs in a fixed order: each deleted id goes to UnsetBunrui, then SaveData, then links in
        ' P_TCN for other grades are dropped, and finally the category list is rebuilt.
        For Each id As Integer In _削除
            N_KAMOKU.UnsetBunrui(id)
        Next
        N_KAMOKU.SaveData(P_TCN, clsGlobal.C_CL)
        '他の学年の単元からも外す
        For Each B As TC_KYOKASHO_BUNRUI_KOMOKU In P_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.ToArray()
            ' ToArray takes a snapshot so that Remove can be called on the live list during the
            ' loop.
            If _削除.Contains(B.BunruiId) Then P_TCN.L_TC_KYOKASHO_BUNRUI_KOMOKU.Remove(B)
        Next

        Dim L As LIST_TC_BUNRUI_KOMOKU = P_TCN.L_TC_BUNRUI_KOMOKU
        L.Clear()
        For Each R As 行 In lstBunrui.Items
            R.KOMOKU.BunruiNm = R.Nm
            ' HyojiJun is taken from L.Count before Add, so the rows get 1, 2, 3, … in list order.
            R.KOMOKU.HyojiJun = L.Count + 1
            L.Add(R.KOMOKU)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' 確認・お知らせ(テストでは上書きして答える)
    ''' </summary>
    Protected Overridable Function Msg(s As String, b As MessageBoxButtons) As DialogResult
        ' The dialog shows the question icon for every message, including the plain OK notice.
        Return MessageBox.Show(Me, s, Me.Text, b, MessageBoxIcon.Question)
    End Function

#End Region

End Class
