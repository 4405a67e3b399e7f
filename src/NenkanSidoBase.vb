Imports System.Runtime.CompilerServices
Imports ComClass
Imports ComShare
Imports ComShare.GL
Imports ComTeacher

<Assembly: InternalsVisibleTo("PRJNenkanSido.Tests")>

''' <summary>
''' 年間指導計画パネル：月見出し・科目列・単元画像を描き、単元の編集を受け付ける
''' </summary>
Public Class NenkanSidoBase
    Inherits UserControl

    ''' <summary>
    ''' Initialize uses this value to decide how much to redo. 時数表示 only re-lays out the scroll bars
    ''' and repaints. 分類項目変更 redraws the unit images. 起動時 and 学年変更 both rebuild everything and clear
    ''' the selection.
    ''' </summary>
    Public Enum Enum初期化種類
        起動時
        分類項目変更
        時数表示
        学年変更
    End Enum

#Region "フィールド"
    Public Property P_TCN As TCN
    Public Property P_CL As CL
    Public Property P_FX As ComTangen.FX
    Public Property P_CR As ComControl.ComRadioButton
    ''' <summary>
    ''' These are attached from outside. SetScroll positions P_HS and P_VS, and their values give
    ''' the scroll offset used by all drawing and hit testing.
    ''' </summary>
    Public WithEvents P_HS As HScrollBar
    Public WithEvents P_VS As VScrollBar
    Public WithEvents P_CB As NenkanSidoCombo
    Public WithEvents P_T1 As Timer

    '拡大率の段階(1～5)
    Private Const C_最小段階 As Integer = 1
    ''' <summary>
    ''' Zoom keeps N_SCALE within these bounds.
    ''' </summary>
    Private Const C_最大段階 As Integer = 5

    '選択中の単元
    Private _SelTAN As WK_TANGEN = Nothing
    '時数 −/+ ボックス
    Private ReadOnly _JB As New NenkanSidoJisuu
    'ドラッグ情報とマウスのX座標
    Private _Drag As DragInfo = Nothing
    ''' <summary>
    ''' Client X of the pointer during a drag. Both OnMouseMove and the edge-scroll timer update it,
    ''' so the drag shadow follows the pointer even while the view scrolls under a still mouse.
    ''' </summary>
    Private _DragX As Integer
#End Region

    ''' <summary>
    ''' Double-buffered user painting avoids flicker, because OnPaint composes several bitmaps on
    ''' every paint. The hours box is a hidden child control whose −/+ buttons act on the unit
    ''' selected at the moment of the click.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        _JB.Visible = False
        Controls.Add(_JB)
        ' _SelTAN is read when the button is clicked, not when the handler is attached.
        ' ShowJisuuBox keeps the box hidden while nothing is selected.
        AddHandler _JB.picM.Click, Sub() ChangeJisuu(_SelTAN, -1)
        AddHandler _JB.picP.Click, Sub() ChangeJisuu(_SelTAN, 1)
    End Sub

#Region "初期化"
    Public Sub Initialize(ByVal kind As Enum初期化種類)
        Select Case kind
            Case Enum初期化種類.時数表示
                SetScroll()
                Invalidate()
            Case Enum初期化種類.分類項目変更
                DrawAll()
            Case Else
                Build(True)
        End Select
    End Sub

    ''' <summary>
    ''' N_NEN is shared state read by the build steps, so it must be set before the rebuild starts.
    ''' </summary>
    Public Sub GakunenChanged(ByVal intNen As Integer)
        N_NEN = intNen
        Initialize(Enum初期化種類.学年変更)
    End Sub

    ''' <summary>
    ''' 計画の作成。blnCreate False は単元の編集内容を残して位置だけ作り直す(拡大縮小)
    ''' </summary>
    Private Sub Build(ByVal blnCreate As Boolean)
        ' The subject list persists across builds, so a build with blnCreate False can keep the
        ' edited units. The month table is recreated on every build.
        If N_KAMOKU Is Nothing Then N_KAMOKU = New LIST_KAMOKU
        If blnCreate Then _SelTAN = Nothing
        N_MONTH = New DIC_MONTH
        N_MONTH.Create(P_TCN, P_CL)
        N_KAMOKU.SetKamokuInfo(P_TCN, P_CL, blnCreate)
        N_KAMOKU.SetJisuuInfo()
        N_KAMOKU.SetTangenInfo(P_TCN, blnCreate)
        N_KAMOKU.SetYoteiInfo(P_TCN)
        N_KAMOKU.CreateKamokuImage()
        DrawAll()
    End Sub

    '単元画像の作り直しと再表示
    Private Sub DrawAll()
        ' The unit image is regenerated first, and then the subject separator lines are drawn onto
        ' P_IMAGE2. Scroll ranges are recomputed because the image size may have changed, and the
        ' hours box moves to the selected unit's new screen position.
        N_KAMOKU.CreateTangenImage()
        Using g As Graphics = Graphics.FromImage(N_KAMOKU.P_IMAGE2)
            N_KAMOKU.DrawKamokuLine(g)
        End Using
        SetScroll()
        ShowJisuuBox()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Stops the drag timer and frees the three bitmaps. Setting P_IMAGE2 to Nothing makes the
    ''' guards in OnPaint, OnResize and P_CB_SelectedIndexChanged skip all drawing afterwards, and a
    ''' second call does no further disposing.
    ''' </summary>
    Public Sub Cleanup()
        P_T1.Stop()
        If N_KAMOKU IsNot Nothing AndAlso N_KAMOKU.P_IMAGE2 IsNot Nothing Then
            N_KAMOKU.P_IMAGE1.Dispose()
            N_KAMOKU.P_IMAGE2.Dispose()
            N_KAMOKU.P_IMAGE2 = Nothing
            N_MONTH.P_IMAGE.Dispose()
        End If
    End Sub
#End Region

#Region "拡大縮小"
    Public Sub ZoomUp()
        Zoom(1)
    End Sub

    Public Sub ZoomDown()
        Zoom(-1)
    End Sub

    ' 段階3が NenkanSidoConst の大きさ。1段階で0.25倍ずつ
    Private Sub Zoom(ByVal d As Integer)
        ' A step that would leave the 1–5 range is ignored without any change.
        If N_SCALE + d < C_最小段階 OrElse N_SCALE + d > C_最大段階 Then Return
        N_SCALE += d
        ' Factor per step: 1 → 0.5, 2 → 0.75, 3 → 1.0, 4 → 1.25, 5 → 1.5. At step 5, for example,
        ' the 11 pt subject font becomes 16.5 pt and the 9.75 pt hours font becomes about 14.6 pt.
        Dim f As Single = 0.5F + 0.25F * (N_SCALE - 1)
        N_DAYW = CInt(C_１日の幅 * f)
        N_科目高さ = CInt(C_科目高さ * f)
        N_行事予定高さ = CInt(C_行事予定高さ * f)
        ' 11 と 9.75 は NenkanSidoGlobals のフォントの初期値
        N_KAMOKUF = New Font(N_KAMOKUF.FontFamily, 11 * f)
        N_JISUUF = New Font(N_JISUUF.FontFamily, 9.75F * f)
        ' Build(False) keeps the units and the selection, so a zoom only recomputes positions and
        ' images.
        Build(False)
    End Sub
#End Region

#Region "スクロール"
    Private ReadOnly Property ViewW As Integer
        Get
            ' Visible width of the unit area: the client width minus the vertical bar and the
            ' fixed subject column.
            Return ClientSize.Width - P_VS.Width - C_科目幅
        End Get
    End Property

    Private ReadOnly Property ViewH As Integer
        Get
            ' Visible height of the unit area. It also loses the hours-total strip height when
            ' that strip is shown.
            Return ClientSize.Height - P_HS.Height - C_月高さ - If(ShowJisuu, C_時数高さ, 0)
        End Get
    End Property

    Private ReadOnly Property ShowJisuu As Boolean
        Get
            Return P_C1 IsNot Nothing AndAlso P_C1.Checked
        End Get
    End Property

    Private Sub SetScroll()
        P_VS.SetBounds(ClientSize.Width - P_VS.Width, 0, P_VS.Width, ClientSize.Height - P_HS.Height)
        P_HS.SetBounds(0, ClientSize.Height - P_HS.Height, ClientSize.Width - P_VS.Width, P_HS.Height)
        ' One arrow step moves the view by one day at the current zoom.
        P_HS.SmallChange = N_DAYW
        P_VS.SmallChange = 20
        SetRange(P_HS, N_KAMOKU.RightPosition(), ViewW)
        SetRange(P_VS, N_KAMOKU.P_IMAGE1.Height, ViewH)
    End Sub

    ''' <summary>
    ''' Lets the value range over 0 to content−view. For example, content 1200 with view 500 gives
    ''' Maximum 1199, LargeChange 500 and a largest value of 700. When content fits inside the view
    ''' the largest value is 0, and the current value is clamped, so shrinking content never leaves
    ''' it out of range.
    ''' </summary>
    Private Shared Sub SetRange(ByVal sb As ScrollBar, ByVal intContent As Integer, ByVal intView As Integer)
        ' A view of zero or less is treated as 1, so LargeChange stays positive when the control
        ' is very small.
        intView = Math.Max(1, intView)
        sb.Maximum = Math.Max(intContent, intView) - 1
        sb.LargeChange = intView
        sb.Value = Math.Min(sb.Value, sb.Maximum - intView + 1)
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Resize can arrive before the bars are attached or the images are built, so layout waits
        ' until both exist.
        If P_HS IsNot Nothing AndAlso N_KAMOKU IsNot Nothing AndAlso N_KAMOKU.P_IMAGE2 IsNot Nothing Then
            SetScroll()
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Both bars share this handler: the hours box follows its unit, and everything repaints with
    ''' the new offsets.
    ''' </summary>
    Private Sub Scroll_ValueChanged() Handles P_HS.ValueChanged, P_VS.ValueChanged
        ShowJisuuBox()
        Invalidate()
    End Sub

    '色付けの項目が変わった
    Private Sub P_CB_SelectedIndexChanged() Handles P_CB.SelectedIndexChanged
        If N_KAMOKU IsNot Nothing AndAlso N_KAMOKU.P_IMAGE2 IsNot Nothing Then DrawAll()
    End Sub

    '行事予定の上下マーク：その月の表示開始行を動かす
    Private Sub ScrollYotei(ByVal S As WK_SCROLL)
        ' The event lists are taken from N_KAMOKU(0). The start offset moves by one and is clamped
        ' to 0..YoteiList.Count−1; with 5 events it stays within 0–4, and with none it stays 0.
        ' DrawAll then rebuilds the images with the new offset.
        Dim Y As WK_YOTEI = N_KAMOKU(0).YOTEI(S.MONTH)
        Y.Offset = Math.Max(0, Math.Min(Y.Offset + If(S.Up, -1, 1), Y.YoteiList.Count - 1))
        DrawAll()
    End Sub

    'ドラッグ中は端でスクロール
    Private Sub P_T1_Tick() Handles P_T1.Tick
        ' Acts only during a drag. Within 20 pixels of either side of the unit area, the view
        ' scrolls one day per tick, clamped to the largest valid value, and _DragX is refreshed so
        ' the shadow keeps pace.
        If _Drag Is Nothing Then Return
        Dim p As Point = PointToClient(Cursor.Position)
        Dim v As Integer = P_HS.Value
        If p.X < C_科目幅 + 20 Then v -= N_DAYW
        If p.X > C_科目幅 + ViewW - 20 Then v += N_DAYW
        P_HS.Value = Math.Max(0, Math.Min(v, P_HS.Maximum - P_HS.LargeChange + 1))
        _DragX = p.X
    End Sub
#End Region

#Region "描画"
    ''' <summary>
    ''' Turns content coordinates (origin at the unit image's top-left) into client coordinates by
    ''' adding the subject column and month header and subtracting the scroll offsets. ToContent is
    ''' its exact inverse.
    ''' </summary>
    Private Function ToScreen(ByVal r As Rectangle) As Rectangle
        r.Offset(C_科目幅 - P_HS.Value, C_月高さ - P_VS.Value)
        Return r
    End Function

    Private Function ToContent(ByVal p As Point) As Point
        Return New Point(p.X - C_科目幅 + P_HS.Value, p.Y - C_月高さ + P_VS.Value)
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Nothing is drawn until Build has produced the images and the scroll bars are attached.
        If N_KAMOKU Is Nothing OrElse N_KAMOKU.P_IMAGE2 Is Nothing OrElse P_HS Is Nothing Then Return
        Dim g As Graphics = e.Graphics
        Dim X0 As Integer = C_科目幅 - P_HS.Value
        Dim Y0 As Integer = C_月高さ - P_VS.Value

        '単元
        g.SetClip(New Rectangle(C_科目幅, C_月高さ, ViewW, ViewH))
        Dim img As Bitmap = N_KAMOKU.P_IMAGE2
        g.DrawImage(img, New Rectangle(X0, Y0, img.Width, img.Height))
        '選択中の単元の移動マーク(選択色と色付けは WK_KAMOKU.DrawTangen が描く)
        If _SelTAN IsNot Nothing AndAlso _Drag Is Nothing Then
            g.FillRectangle(New SolidBrush(C_移動ボタン), ToScreen(MoveMark(_SelTAN, True)))
            g.FillRectangle(New SolidBrush(C_移動ボタン), ToScreen(MoveMark(_SelTAN, False)))
        End If
        ' The move handles above are suppressed while dragging; the shadow and the drop marker
        ' replace them.
        If _Drag IsNot Nothing Then
            Dim T As WK_TANGEN = _Drag.TAN
            ' cx is the pointer X in content coordinates. A left-handle drag puts the shadow's
            ' left edge at the pointer, and a right-handle drag puts its right edge there.
            Dim cx As Integer = _DragX - X0
            Dim R As Rectangle = T.Box
            R.X = If(_Drag.Direction = DragInfo.EnmDirection.Left, cx, cx - R.Width)
            g.FillRectangle(New SolidBrush(C_ドラッグ時の影), ToScreen(R))
            Dim L As List(Of WK_TANGEN) = T.KMK.TANGEN
            ' The marker is a 4-pixel bar at the left edge of the unit that would follow the drop.
            ' When dropping at the end, it sits at the right edge of the last unit; the list
            ' always holds at least the dragged unit.
            Dim i As Integer = DropIndex(T, cx)
            Dim mx As Integer = If(i < L.Count, L(i).Box.Left, L(L.Count - 1).Box.Right)
            g.FillRectangle(New SolidBrush(C_移動先マーク), ToScreen(New Rectangle(mx - 2, T.KMK.Box.Top, 4, T.KMK.Box.Height)))
        End If

        '月見出し
        g.SetClip(New Rectangle(C_科目幅, 0, ViewW, C_月高さ))
        g.DrawImage(N_MONTH.P_IMAGE, New Rectangle(X0, 0, N_MONTH.P_IMAGE.Width, C_月高さ))
        '科目
        g.SetClip(New Rectangle(0, C_月高さ, C_科目幅, ViewH))
        img = N_KAMOKU.P_IMAGE1
        g.DrawImage(img, New Rectangle(0, Y0, img.Width, img.Height))
        g.ResetClip()
        g.FillRectangle(New SolidBrush(C_月背景), 0, 0, C_科目幅, C_月高さ)

        '時数(単元の計 / 標準)
        If ShowJisuu Then
            ' The strip sits directly below the unit area. Each month cell shows the units' total
            ' over the standard, in red when the total is larger: 12/10 is red and 8/10 is black.
            ' Months of zero width are skipped.
            Dim Y As Integer = C_月高さ + ViewH
            g.FillRectangle(New SolidBrush(C_時数背景), 0, Y, C_科目幅 + ViewW, C_時数高さ)
            DrawString(g, New Rectangle(0, Y, C_科目幅, C_時数高さ), Color.Black, "時数", TextType.時数合計)
            g.SetClip(New Rectangle(C_科目幅, Y, ViewW, C_時数高さ))
            For Each M As Integer In N_MONTH.Keys
                Dim MON As WK_MONTH = N_MONTH(M)
                If MON.W = 0 Then Continue For
                Dim TJ() As Decimal = N_KAMOKU.TotalJisuu(P_CL, M)
                Dim R As New Rectangle(X0 + MON.X, Y, MON.W, C_時数高さ)
                DrawString(g, R, If(TJ(0) > TJ(1), Color.Red, Color.Black), TJ(0).ToString("0.#") & "/" & TJ(1).ToString("0.#"), TextType.時数合計)
                g.DrawLine(New Pen(C_線色), R.Right - 1, Y, R.Right - 1, R.Bottom)
            Next
            g.ResetClip()
        End If
    End Sub
#End Region

#Region "マウス"
    Private ReadOnly Property TTP As NenkanSidoToolTip
        Get
            ' Takes the first tooltip child; First throws if none has been added to Controls.
            Return Controls.OfType(Of NenkanSidoToolTip)().First()
        End Get
    End Property

    '指定位置(内容座標)の単元
    Private Function TangenAt(ByVal cp As Point) As WK_TANGEN
        For Each KMK As WK_KAMOKU In N_KAMOKU
            Dim T As WK_TANGEN = KMK.TangenAt(cp)
            If T IsNot Nothing Then Return T
        Next
        Return Nothing
    End Function

    '移動マーク(単元の左端/右端)
    Private Function MoveMark(ByVal T As WK_TANGEN, ByVal blnLeft As Boolean) As Rectangle
        Dim R As Rectangle = T.Box
        Return New Rectangle(If(blnLeft, R.Left, R.Right - 8), R.Top + (R.Height - C_マークサイズ) \ 2, 8, C_マークサイズ)
    End Function

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        ' Clicks on the subject column, the month header or the hours strip are ignored. Focus is
        ' taken first so the control receives keyboard input afterwards.
        If N_KAMOKU Is Nothing OrElse e.X < C_科目幅 OrElse e.Y < C_月高さ OrElse e.Y >= C_月高さ + ViewH Then Return
        Dim cp As Point = ToContent(e.Location)
        Dim T As WK_TANGEN = TangenAt(cp)

        If e.Button = MouseButtons.Right Then
            If T Is Nothing Then Return
            SelectTangen(T)
            Dim m As New ContextMenuStrip
            ' The menu text depends on BunkatuFlag, and DeleteAsk asks for confirmation before
            ' anything is removed.
            m.Items.Add(If(T.BunkatuFlag, "分割を元に戻す...", "削除..."), Nothing, Sub() DeleteAsk(T))
            m.Show(Me, e.Location)
            Return
        End If

        ' Left-click hit tests run in this order: event up/down marks, the subject's add button,
        ' then the selected unit's move handles. Anything else, including empty space, ends in
        ' SelectTangen, which clears the selection when T is Nothing.
        For Each S As WK_SCROLL In N_UPDOWN
            If S.Box.Contains(cp) Then
                ScrollYotei(S)
                Return
            End If
        Next

        ' This check receives the client point and both scroll bars rather than the content point.
        Dim KMK As WK_KAMOKU = N_KAMOKU.CheckTangenAddButton(e.Location, P_HS, P_VS)
        If KMK IsNot Nothing Then
            ShowAddMenu(KMK, e.Location)
            Return
        End If

        If _SelTAN IsNot Nothing Then
            For Each blnLeft As Boolean In {True, False}
                If MoveMark(_SelTAN, blnLeft).Contains(cp) Then
                    ' A drag can start only from a handle of the unit already selected. The hours
                    ' box is hidden, and the edge-scroll timer runs until mouse up.
                    _Drag = New DragInfo(If(blnLeft, DragInfo.EnmDirection.Left, DragInfo.EnmDirection.Right), _SelTAN)
                    _DragX = e.X
                    _JB.Visible = False
                    P_T1.Start()
                    Return
                End If
            Next
        End If

        SelectTangen(T)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If N_KAMOKU Is Nothing OrElse N_KAMOKU.P_IMAGE2 Is Nothing Then Return
        If _Drag IsNot Nothing Then
            _DragX = e.X
            Invalidate()
            Return
        End If
        ' Outside the unit area the tooltip is hidden; over a unit it shows the unit name beside
        ' the pointer.
        Dim T As WK_TANGEN = If(e.X < C_科目幅 OrElse e.Y < C_月高さ OrElse e.Y >= C_月高さ + ViewH, Nothing, TangenAt(ToContent(e.Location)))
        If T Is Nothing Then
            HideToolTip()
        Else
            TTP.ShowToolTip(T.TangenNm, New Point(e.X + 12, e.Y - 4))
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' The target is computed from the release point in content coordinates, so a drop after
        ' edge scrolling lands where the marker was drawn. _Drag is cleared before MoveTangen, so
        ' the redraw shows the normal selection again.
        If _Drag Is Nothing Then Return
        P_T1.Stop()
        Dim T As WK_TANGEN = _Drag.TAN
        _Drag = Nothing
        MoveTangen(T, DropIndex(T, ToContent(e.Location).X))
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        HideToolTip()
    End Sub

    Private Sub HideToolTip()
        TTP.Reset()
        TTP.Visible = False
    End Sub
#End Region

#Region "単元の編集"
    Private Sub SelectTangen(ByVal T As WK_TANGEN)
        ' ResetSelectedInfo runs before the new unit is flagged, so the previous unit's flags are
        ' cleared first; DrawAll is needed because selection is drawn into the unit image.
        N_KAMOKU.ResetSelectedInfo()
        _SelTAN = T
        If T IsNot Nothing Then
            T.Selected = True
            T.Current = True
        End If
        DrawAll()
    End Sub

    Private Sub ShowJisuuBox()
        ' Hidden when nothing is selected or during a drag; otherwise the box is placed over the
        ' unit's screen rectangle.
        If _SelTAN Is Nothing OrElse _Drag IsNot Nothing Then
            _JB.Visible = False
        Else
            _JB.SetTangen(_SelTAN, ToScreen(_SelTAN.Box))
        End If
    End Sub

    '単元の並べ直し後の再描画
    Private Sub Rebuild(ByVal KMK As WK_KAMOKU)
        KMK.SetTangenInfo()
        DrawAll()
    End Sub

    ''' <summary>
    ''' 時数を d 増減する(1未満にはしない)。後ろの単元は SetTangenInfo でずれる
    ''' </summary>
    Friend Function ChangeJisuu(ByVal T As WK_TANGEN, ByVal d As Integer) As Boolean
        ' Refuses any change that would take the hours below 1 and returns False, for example 1
        ' hour with d = −1. True means the subject was re-laid out.
        If T.Jisuu + d < 1 Then Return False
        T.Jisuu += d
        Rebuild(T.KMK)
        Return True
    End Function

    ''' <summary>
    ''' 単元を移動する。intIndex は移動前の並びで前に入れる位置(Count = 最後)
    ''' </summary>
    Friend Sub MoveTangen(ByVal T As WK_TANGEN, ByVal intIndex As Integer)
        ' When T moves later in the list, the index is reduced by one after removal. With A B C D,
        ' moving A (i=0) to 3 uses 2 and gives B C A D. Dropping at i or i+1 leaves the order
        ' unchanged, and Count appends.
        Dim L As List(Of WK_TANGEN) = T.KMK.TANGEN
        Dim i As Integer = L.IndexOf(T)
        L.RemoveAt(i)
        If intIndex > i Then intIndex -= 1
        L.Insert(intIndex, T)
        Rebuild(T.KMK)
    End Sub

    'ドロップ位置：単元の中心より左ならその前
    Friend Function DropIndex(ByVal T As WK_TANGEN, ByVal cx As Integer) As Integer
        ' Returns the first unit whose midpoint lies right of cx, or Count after the last. With
        ' boxes at 0–100 and 100–200, cx 40 gives 0, cx 60 gives 1 and cx 160 gives 2. The dragged
        ' unit is included, and MoveTangen allows for that.
        Dim L As List(Of WK_TANGEN) = T.KMK.TANGEN
        For i As Integer = 0 To L.Count - 1
            If cx < L(i).Box.Left + L(i).Box.Width \ 2 Then Return i
        Next
        Return L.Count
    End Function

    ''' <summary>
    ''' 単元を削除する：分割単元は時数を分割元へ戻す、教科書単元は REMOVED へ、自作単元は破棄
    ''' </summary>
    Friend Sub DeleteTangen(ByVal T As WK_TANGEN)
        ' A unit kept in REMOVED is what ShowAddMenu later offers for restoring. A unit with
        ' Jisaku 1 that is not a split part is only removed from TANGEN. Clearing the flags keeps
        ' a restored unit from coming back selected.
        Dim KMK As WK_KAMOKU = T.KMK
        KMK.TANGEN.Remove(T)
        If T.BunkatuFlag Then
            T.BunkatuMoto.Jisuu += T.Jisuu
        ElseIf T.Jisaku <> 1 Then
            KMK.REMOVED.Add(T)
        End If
        T.Selected = False
        T.Current = False
        If _SelTAN Is T Then _SelTAN = Nothing
        Rebuild(KMK)
    End Sub

    Private Sub DeleteAsk(ByVal T As WK_TANGEN)
        ' T is deleted only when the confirmation dialog returns OK; Using disposes the dialog
        ' either way.
        Using dlg As New F_TangenDelete
            dlg.P_TAN = T
            If dlg.ShowDialog(Me) = DialogResult.OK Then DeleteTangen(T)
        End Using
    End Sub

    ''' <summary>
    ''' 単元を科目の最後に加える：R が削除済み単元なら復元、Nothing なら名前 strName の自作単元(1時間)
    ''' </summary>
    Friend Function AddTangen(ByVal KMK As WK_KAMOKU, ByVal R As WK_TANGEN, ByVal strName As String) As WK_TANGEN
        ' A new unit gets a fresh code from the unit table, the current year and grade, and one
        ' hour. A restored unit keeps its own data and hours and is only taken out of REMOVED.
        ' Either way it goes to the end of the subject and the subject is re-laid out.
        If R Is Nothing Then
            R = New WK_TANGEN
            R.KMK = KMK
            R.TangenNm = strName
            R.Jisaku = 1
            R.KYO = New TC_KYOUKASHO_TANGEN With {
                .Nendo = clsGlobal.G_Nendo, .Nen = N_NEN, .SubjectCd = KMK.SubjectCd,
                .SubjectSeqNo = clsUtil.科目連番変換(KMK.SubjectCd, KMK.SeqNo, KMK.BaseFlg),
                .KyoukashoTangenCd = P_TCN.L_TC_KYOUKASHO_TANGEN.NewTangenCd(),
                .TangenNm = strName, .JisakuFlg = 1}
            R.Jisuu = 1
        Else
            KMK.REMOVED.Remove(R)
        End If
        KMK.TANGEN.Add(R)
        Rebuild(KMK)
        Return R
    End Function

    '「＋」：削除済み単元の復元か自作単元の追加を選ぶ
    Private Sub ShowAddMenu(ByVal KMK As WK_KAMOKU, ByVal p As Point)
        Dim m As New ContextMenuStrip
        For Each R As WK_TANGEN In KMK.REMOVED
            ' Each menu entry's handler restores the unit that entry was built for.
            Dim RR As WK_TANGEN = R
            m.Items.Add("復元：" & R.TangenNm & "（" & R.Jisuu.ToString & "時間）", Nothing, Sub() AddTangen(KMK, RR, Nothing))
        Next
        m.Items.Add("自作単元を追加...", Nothing,
            Sub()
                Dim s As String = InputBox("単元名を入力してください", "自作単元の追加")
                ' InputBox returns an empty string on Cancel, so cancelling or entering nothing
                ' adds no unit.
                If s <> String.Empty Then AddTangen(KMK, Nothing, s)
            End Sub)
        m.Show(Me, p)
    End Sub
#End Region

    ''' <summary>
    ''' デバッグ出力：科目と単元(名前、時数、最初/最後の時数枠、月)
    ''' </summary>
    Public Sub DebugX()
        For Each KMK As WK_KAMOKU In N_KAMOKU
            ' Entry SeqNo 0 holds the events row, which has no units, so it is skipped.
            If KMK.SeqNo = 0 Then Continue For
            Console.WriteLine("{0} {1} 標準{2} 計{3}", KMK.SeqNo, KMK.KamokuNm, KMK.HyojunJisuu, KMK.TotalJisuu)
            For Each T As WK_TANGEN In KMK.TANGEN
                ' Slot positions are indexes into the subject's slot list, −1 when the unit has no
                ' slots; the months are then printed blank.
                Console.WriteLine("  {0} {1}時間 枠{2}-{3} {4}月-{5}月", T.TangenNm, T.Jisuu,
                    KMK.JISU.IndexOf(T.JISU.FirstOrDefault), KMK.JISU.IndexOf(T.JISU.LastOrDefault), T.JISU.FirstOrDefault?.MONTH, T.JISU.LastOrDefault?.MONTH)
            Next
        Next
    End Sub
End Class
