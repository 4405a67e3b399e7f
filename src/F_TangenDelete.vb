''' <summary>
''' Sets up the delete/revert form for the unit in P_TAN: on load it picks the title and one header
''' label from the unit's flags, then shows its name and Jisuu.
''' </summary>
Public Class F_TangenDelete

    ''' <summary>
    ''' Must be set before the form loads.
    ''' </summary>
    Public P_TAN As WK_TANGEN


    Protected Overrides Sub OnLoad(e As EventArgs)

        MyBase.OnLoad(e)

        ' BunkatuFlag outranks Jisaku; only lblHeader3 stays, moved up to lblHeader1's spot.
        If P_TAN.BunkatuFlag Then
            Me.TitleString = "分割単元を元に戻す"
            lblHeader1.Visible = False
            lblHeader2.Visible = False
            lblHeader3.Location = lblHeader1.Location
        Else
            ' Any Jisaku other than 1, such as 0 or 2, counts as a textbook unit.
            If P_TAN.Jisaku <> 1 Then
                Me.TitleString = "教科書単元の削除"
                lblHeader2.Visible = False
                lblHeader3.Visible = False
            Else
                Me.TitleString = "自作単元の削除"
                lblHeader1.Visible = False
                lblHeader3.Visible = False
                lblHeader2.Location = lblHeader1.Location
            End If
        End If

        lblTangenNm.Text = P_TAN.TangenNm
        lblJisuu.Text = P_TAN.Jisuu.ToString()
    End Sub


End Class
