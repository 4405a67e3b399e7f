''' <summary>
''' Draws an add button just right of the subject item KMK and keeps the drawn rectangle in Box. Box
''' is only set inside DrawButton, so RightPosition gives a useful value only after a draw. The
''' button is filled, outlined, labelled with "＋", and then DrawFrame adds a bevel inside the same
''' rectangle.
''' </summary>
Public Class WK_ADDBUTTON
    '科目項目
    Public Property KMK As WK_KAMOKU = Nothing
    '領域
    Public Property Box As Drawing.Rectangle
    '余白
    Private C_左右余白 As Integer = 10
    ''' <summary>
    ''' 単元追加ボタン表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DrawButton(g As Drawing.Graphics)

        ' The button starts C_左右余白 (10) pixels right of the position KMK reports for
        ' RightPosition(True).
        Dim cX As Integer = Me.KMK.RightPosition(True) + C_左右余白
        ' The division is floating point and is rounded into an Integer, so a height of 40 gives
        ' Top + 10 and a height of 30 gives 7.5, which rounds to 8; with half the height as its
        ' own height, the button is vertically centred.
        Dim cY As Integer = Me.KMK.Box.Top + (Me.KMK.Box.Height / 4)

        '枠線の位置
        Me.Box = New Drawing.Rectangle(cX, cY, 30, Me.KMK.Box.Height / 2)
        '枠線で囲む
        Using br As New Drawing.SolidBrush(C_単元追加ボタン)
            g.FillRectangle(br, Me.Box)
        End Using
        g.DrawRectangle(Drawing.Pens.Black, Me.Box)
        '描画
        DrawString(g, Me.Box, Color.Black, "＋", TextType.単元追加, Nothing)
        '立体的に見せる
        DrawFrame(g)

    End Sub
    ''' <summary>
    ''' 立体的に見せる
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawFrame(ByVal g As Drawing.Graphics)
        ' Alpha 10 and 20 give faint copies of the button colour, which are laid over the second
        ' and third bevel lines.
        Dim cLight1 As Drawing.Color = Color.FromArgb(10, C_単元追加ボタン)
        Dim cLight2 As Drawing.Color = Color.FromArgb(20, C_単元追加ボタン)
        Dim intLeft As Integer = Me.Box.Left + 1
        Dim intTop As Integer = Me.Box.Top + 1
        ' Right and Bottom lie one past the last pixel, so subtracting 2 keeps the bevel one pixel
        ' inside the outline; Box (100, 50, 30, 20) gives 101..128 by 51..68.
        Dim intRight As Integer = Me.Box.Right - 2
        Dim intBottom As Integer = Me.Box.Bottom - 2
        '右
        For i As Integer = 0 To 2
            ' Each side gets three lines, each one pixel further inward; the right and bottom
            ' sides are silver and the top and left sides are white, which gives a raised look.
            g.DrawLine(New Drawing.Pen(Color.Silver), intRight - i, intTop + i, intRight - i, intBottom - i)
            Select Case i
                Case 1
                    g.DrawLine(New Drawing.Pen(cLight1), intRight - i, intTop + i, intRight - i, intBottom - i)
                Case 2
                    g.DrawLine(New Drawing.Pen(cLight2), intRight - i, intTop + i, intRight - i, intBottom - i)
            End Select
        Next
        '下
        For i As Integer = 0 To 2
            g.DrawLine(New Drawing.Pen(Color.Silver), intLeft + i, intBottom - i, intRight - i, intBottom - i)
            Select Case i
                Case 1
                    g.DrawLine(New Drawing.Pen(cLight1), intLeft + i, intBottom - i, intRight - i, intBottom - i)
                Case 2
                    g.DrawLine(New Drawing.Pen(cLight2), intLeft + i, intBottom - i, intRight - i, intBottom - i)
            End Select
        Next
        '上
        For i As Integer = 0 To 2
            g.DrawLine(New Drawing.Pen(Color.White), intLeft + i, intTop + i, intRight - i, intTop + i)
            Select Case i
                Case 1
                    g.DrawLine(New Drawing.Pen(cLight1), intLeft + i, intTop + i, intRight - i, intTop + i)
                Case 2
                    g.DrawLine(New Drawing.Pen(cLight2), intLeft + i, intTop + i, intRight - i, intTop + i)
            End Select
        Next
        '左
        For i As Integer = 0 To 2
            g.DrawLine(New Drawing.Pen(Color.White), intLeft + i, intTop + i, intLeft + i, intBottom - i)
            Select Case i
                Case 1
                    g.DrawLine(New Drawing.Pen(cLight1), intLeft + i, intTop + i, intLeft + i, intBottom - i)
                Case 2
                    g.DrawLine(New Drawing.Pen(cLight2), intLeft + i, intTop + i, intLeft + i, intBottom - i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' ボタン右の座標
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RightPosition() As Integer
        ' This is 0 until DrawButton has set Box.
        Return Me.Box.Right
    End Function
End Class
