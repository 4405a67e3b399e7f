Imports ComClass
Imports ComShare.GL
Imports ComTeacher

''' <summary>
''' 月の列：授業日数と画面上の幅・位置
''' </summary>
Partial Public Class WK_MONTH
    '授業日数(学期中の平日から休日を除いた日数)
    Public Property DAYS As Integer = 0
    '幅
    Public Property W As Integer = 0
    'X座標
    Public Property X As Integer = 0
End Class

''' <summary>
''' 年度の月(4～12、1～3の順)
''' </summary>
Partial Public Class DIC_MONTH
    Inherits Dictionary(Of Integer, WK_MONTH)

    '月見出しの画像
    Public P_IMAGE As Bitmap = Nothing

    '***************************************************************************
    '機能：月情報の生成と月見出し画像の作成(学年 N_NEN)
    '***************************************************************************
    Public Sub Create(TCN As TCN, CL As CL)
        ' Clearing first means each call rebuilds the months for the current grade and data.
        Me.Clear()
        Dim X As Integer = 0

        For Each M As Integer In New Integer() {4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2, 3}
            ' The school year starts in April, so for year N the months January to March fall in
            ' year N+1.
            Dim Y As Integer = clsGlobal.G_Nendo
            If M <= 3 Then Y += 1

            Dim MON As New WK_MONTH
            For i As Integer = 1 To Date.DaysInMonth(Y, M)
                Dim DT As New Date(Y, M, i)
                If DT.DayOfWeek = DayOfWeek.Saturday OrElse DT.DayOfWeek = DayOfWeek.Sunday Then Continue For

                '学期の外の日は授業日数に含めない
                Dim blnGakki As Boolean = False
                For Each P As TC_PERIOD In TCN.L_TC_PERIOD.LIST
                    ' A day counts when any period includes it, with both end dates inclusive.
                    If P.FromDate <= DT AndAlso DT <= P.ToDate Then blnGakki = True
                Next
                If Not blnGakki Then Continue For

                '休日は授業日数に含めない
                Dim LST As LIST_TC_ZENKO_YOTEI = TCN.TC.L_TC_YOTEI.FIndZenko(DT)
                ' A holiday flag only matters when it is set in the schedule entry for grade
                ' N_NEN.
                If LST.Count > 0 AndAlso LST.HaveYotei(N_NEN) AndAlso LST.連結(N_NEN).KyujitsuFlg = 1 Then Continue For

                MON.DAYS += 1
            Next

            If MON.DAYS <> 0 OrElse C_授業日数ゼロ月 Then
                ' Short months are widened to the threshold. For example, 3 days with a threshold
                ' of 5 gives 5 × N_DAYW. Months left at width 0 take no space.
                MON.W = Math.Max(MON.DAYS, C_日数しきい値) * N_DAYW
            End If
            ' X is set even for zero-width months, so the next month starts at the same place.
            MON.X = X
            X += MON.W
            Me.Add(M, MON)
        Next

        '月見出し画像
        P_IMAGE = New Bitmap(Math.Max(X, 1), C_月高さ)
        Using G As Graphics = Graphics.FromImage(P_IMAGE)
            G.FillRectangle(New SolidBrush(C_月背景), 0, 0, P_IMAGE.Width, C_月高さ)
            For Each M As Integer In Me.Keys
                Dim MON As WK_MONTH = Me(M)
                ' Hidden months get neither a label nor a separator line.
                If MON.W = 0 Then Continue For
                DrawString(G, New Rectangle(MON.X, 0, MON.W, C_月高さ), Color.Black, M & "月", TextType.月)
                G.DrawLine(New Pen(C_線色), MON.X + MON.W - 1, 0, MON.X + MON.W - 1, C_月高さ)
            Next
            G.DrawLine(New Pen(C_線色), 0, C_月高さ - 1, P_IMAGE.Width, C_月高さ - 1)
        End Using
    End Sub
End Class
