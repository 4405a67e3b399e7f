''' <summary>
''' Shows a label-sized popup above a point only once its position has stopped changing, then hides
''' it on Timer1's next tick. ShowToolTip positions the popup and starts Timer2, Timer2 polls for a
''' steady location, and Reset cancels a pending display.
''' </summary>
Public Class NenkanSidoToolTip
    Public Sub ShowToolTip(ByVal strText As String, ByVal p As Point)
        Me.Label1.Text = strText
        Me.Width = Me.Label1.Width + 4
        Me.Height = Me.Label1.Height + 4
        Me.Location = New Point(p.X, p.Y - Me.Height)
        Me.Timer2.Enabled = True
    End Sub

    Public Sub Reset()
        Me.Timer2.Enabled = False
        _Set = False
    End Sub

    Private Sub Timer1_Tick() Handles Timer1.Tick
        Me.Visible = False
        Me.Timer1.Enabled = False
    End Sub

    Private _P As Point
    Private _Set As Boolean = False
    Private Sub Timer2_Tick() Handles Timer2.Tick
        If _Set = False Then
            _P = Me.Location
            _Set = True
            Return
        End If
        Dim D As Single
        ' The tip is shown only if the location moved less than 4 pixels since the last tick; any
        ' larger move restarts the wait from the new position.
        D = Math.Sqrt((_P.X - Me.Location.X) * (_P.X - Me.Location.X) + (_P.Y - Me.Location.Y) * (_P.Y - Me.Location.Y))
        If D < 4 Then
            Me.Visible = True
            Me.Timer2.Enabled = False
            Me.Timer1.Enabled = True
            _Set = False
            RaiseEvent ToolTipShown()
        Else
            _P = Me.Location
        End If
    End Sub

    Public Event ToolTipShown()
End Class
