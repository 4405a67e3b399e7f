''' <summary>
''' Lays out picM, lblJisuu and picP in a row so the label, capped at 30 wide, is centred over a
''' given rectangle, then shows the control.
''' </summary>
Public Class NenkanSidoJisuu

    Public Sub SetTangen(ByVal TAN As WK_TANGEN, ByVal r As Rectangle)
        Me.lblJisuu.Text = TAN.KYO.Jisuu.ToString
        If r.Width < 30 Then
            Me.lblJisuu.Width = r.Width
        Else
            Me.lblJisuu.Width = 30
        End If

        Dim X As Integer = r.Left + r.Width / 2 - Me.lblJisuu.Width / 2
        ' Shifting left by picM's width plus the 6 gap puts the label's centre on the rectangle's
        ' centre.
        X = X - 6 - Me.picM.Width
        Me.Left = X
        Me.Top = r.Top
        Me.Width = Me.picM.Width + 6 + Me.lblJisuu.Width + 6 + Me.picP.Width
        Me.Height = 20

        Me.lblJisuu.Left = Me.picM.Width + 6
        Me.picP.Left = Me.picM.Width + 6 + Me.lblJisuu.Width + 6
        Me.Visible = True
    End Sub
End Class
