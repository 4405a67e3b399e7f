' Stand-in for the suite's PRJ_Gyoujiyotei screen (行事予定): the school's events by date.
' A plain dialog: a grid of date, text, holiday flag and grades, written to the store (G_DB) on OK.
Imports ComDB.DBGlobal
Imports ComTeacher

Namespace PRJ_Gyoujiyotei

    Public Class F_Gyoujiyotei
        Inherits ComControl.ComHimaSubFormA

        Public execMode As Integer

        Friend WithEvents grdYotei As New DataGridView With {.Location = New Point(12, 12), .Size = New Size(600, 420), .RowHeadersVisible = False}

        Public Sub New()
            PRJ_Syuuan.準備(Me, "行事予定", 624, 500)
            grdYotei.Columns.Add("datDate", "日付")
            grdYotei.Columns.Add("Yotei", "行事")
            grdYotei.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "KyujitsuFlg", .HeaderText = "休日"})
            grdYotei.Columns.Add("NenFlg", "学年")
            grdYotei.Columns("Yotei").Width = 300
            grdYotei.Columns("KyujitsuFlg").Width = 50
            Controls.Add(grdYotei)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            For Each Y In G_TC.L_TC_YOTEI.OrderBy(Function(x) x.datDate)
                grdYotei.Rows.Add(Y.datDate.ToString("yyyy/MM/dd"), Y.Yotei, Y.KyujitsuFlg = 1, Y.NenFlg)
            Next
        End Sub

        ''' <summary>日付の無い行は捨てて、行事予定の表を置き換える</summary>
        Private Sub btnOK_Click() Handles btnOK.Click
            Dim L As New List(Of TC_YOTEI)
            For Each r As DataGridViewRow In grdYotei.Rows
                Dim d As Date
                If r.IsNewRow OrElse Not Date.TryParse(Convert.ToString(r.Cells(0).Value), d) Then Continue For
                L.Add(New TC_YOTEI With {.datDate = d, .Yotei = Convert.ToString(r.Cells(1).Value),
                    .KyujitsuFlg = If(CBool(If(r.Cells(2).Value, False)), 1, 0), .NenFlg = Convert.ToString(r.Cells(3).Value)})
            Next
            PRJ_Syuuan.書込(Sub() G_DB.Save("TC_YOTEI", L, Function(x) False))
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
