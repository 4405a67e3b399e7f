' Stand-in for the suite's ComControl library (base screens and controls).
' Plain Windows Forms, laid out simply; no art (buttons show their caption or image name as text).
Namespace ComControl

#Region "画面の基底"

    Public Class ComHimaForm
        Inherits Form

        Public Enum タイトルアイコン
            カレンダー_ICON
        End Enum

        Public Property IconImage As タイトルアイコン
        Public Property MenuNo As ComShare.CS.clsCst.メニューNO

        ''' <summary>画面のタイトル（ウィンドウの文字）</summary>
        Public Property Title As String
            Get
                Return Me.Text
            End Get
            Set(value As String)
                Me.Text = value
            End Set
        End Property
    End Class

    Public Class ComHimaFormB
        Inherits ComHimaForm

        Public Enum 画面表示理由
            起動時
        End Enum
        Public Enum 学期種類
            なし
        End Enum
        Public Enum クローズ種類
            戻る
        End Enum
        Public Enum 教科フレーム種類
            教科コン枠表示
        End Enum

        Public Property 全校学年コンボ使用 As Boolean
        Public Property 全校年度コンボ使用 As Boolean
        Public Property 全校管理 As Boolean
        Public Property 学級コンボ使用 As Boolean
        Public Property 教科コンボ使用 As Boolean
        Public Property 学期コンボ種類 As 学期種類
        Public Property 戻るボタン As クローズ種類
        Public Property 教科フレーム As 教科フレーム種類
    End Class

    ''' <summary>
    ''' 年間指導計画などの画面の基底：上に pnlOther（ボタン類・学年コンボ・印刷・Excel・閉じる）、
    ''' 右に pnlRight（ボタンを上から順に並べる）、残りが pnlFill。
    ''' </summary>
    Public Class ComHimaFormC
        Inherits ComHimaFormB

        Public WithEvents pnlBase As Panel
        Public WithEvents pnlOther As Panel
        Public WithEvents pnlRight As ComHimaSubPanel
        Public WithEvents pnlFill As Panel
        Public WithEvents btnClose As ComHimaButton
        Public WithEvents btnCancel As ComHimaButton
        Public WithEvents btnPrint As ComHimaButton
        Public WithEvents btnExcel As ComHimaButton
        Public WithEvents cmbSubject As ComboBox
        Public WithEvents cmbGaki As ComboBox
        Public WithEvents cmbNen As ComboBox
        Public WithEvents picSubject1, picSubject2, picSubject3, picSubject4, picSubject5,
            picSubject6, picSubject7, picSubject8, picSubject9 As PictureBox

        Private _pnlHead As FlowLayoutPanel
        Private _並び As List(Of Control)
        Private _前の学年 As Integer = -1

        Public Sub New()
            pnlBase = New Panel With {.Dock = DockStyle.Fill}
            pnlOther = New Panel With {.Dock = DockStyle.Top, .Height = 50}
            pnlRight = New ComHimaSubPanel With {.Dock = DockStyle.Right, .Width = 225}
            pnlFill = New Panel With {.Dock = DockStyle.Fill}
            ' 上の右寄せ：学年・印刷・Excel・閉じる
            _pnlHead = New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 560, .WrapContents = False}
            cmbNen = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 80, .Margin = New Padding(3, 12, 20, 3)}
            btnPrint = New ComHimaButton With {.Caption = "印刷", .Size = New Size(100, 43)}
            btnExcel = New ComHimaButton With {.Caption = "Excel", .Size = New Size(100, 43)}
            btnClose = New ComHimaButton With {.Size = New Size(150, 43)}
            _pnlHead.Controls.AddRange(New Control() {New Label With {.Text = "学年", .AutoSize = True, .Margin = New Padding(3, 16, 3, 3)},
                                                     cmbNen, btnPrint, btnExcel, btnClose})
            pnlOther.Controls.Add(_pnlHead)
            ' 使わない部品（隠したまま）
            btnCancel = New ComHimaButton With {.Visible = False}
            cmbSubject = New ComboBox With {.Visible = False}
            cmbGaki = New ComboBox With {.Visible = False}
            pnlOther.Controls.AddRange(New Control() {btnCancel, cmbSubject, cmbGaki})
            picSubject1 = New PictureBox : picSubject2 = New PictureBox : picSubject3 = New PictureBox
            picSubject4 = New PictureBox : picSubject5 = New PictureBox : picSubject6 = New PictureBox
            picSubject7 = New PictureBox : picSubject8 = New PictureBox : picSubject9 = New PictureBox
            ' 追加の逆順にドッキングされる
            pnlBase.Controls.AddRange(New Control() {pnlFill, pnlRight, pnlOther})
            Me.Controls.Add(pnlBase)
            ' 設計時の大きさ（派生画面の部品の Anchor はこの大きさを基準にする）
            Me.ClientSize = New Size(1101, 607)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            ' 右のボタンは設計時の上下順に並べる
            _並び = pnlRight.Controls.Cast(Of Control).OrderBy(Function(c) c.Top).ToList()
            For Each c In _並び
                c.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            Next
            AddHandler pnlRight.Layout, AddressOf pnlRight_Layout

            ' 学年コンボ（データの学年）
            Dim lst As New List(Of KeyValuePair(Of Integer, String))
            For Each n In ComShare.GL.clsGlobal.C_CL.L_JD_MSUBJECT.Select(Function(s) s.Nen).Distinct().OrderBy(Function(x) x)
                lst.Add(New KeyValuePair(Of Integer, String)(n, n & "年"))
            Next
            cmbNen.DisplayMember = "Value"
            cmbNen.ValueMember = "Key"
            cmbNen.DataSource = lst
            _前の学年 = cmbNen.SelectedIndex

            MyBase.OnLoad(e)
            ModuleInitialize()
            AddHandler cmbNen.SelectedIndexChanged, AddressOf cmbNen_SelectedIndexChanged
            pnlRight.PerformLayout()
        End Sub

        Private Sub pnlRight_Layout(sender As Object, e As LayoutEventArgs)
            Dim y As Integer = pnlRight.ArrangeValue
            For Each c In _並び
                If Not c.Visible AndAlso pnlRight.Visible Then Continue For
                c.Top = y
                y += c.Height + pnlRight.ArrangeValue
            Next
        End Sub

        ''' <summary>学年変更：前処理が False なら元の学年に戻す</summary>
        Private Sub cmbNen_SelectedIndexChanged(sender As Object, e As EventArgs)
            If cmbNen.SelectedIndex = _前の学年 Then Exit Sub
            If Not OnPreNenChanged() Then
                cmbNen.SelectedIndex = _前の学年
                Exit Sub
            End If
            _前の学年 = cmbNen.SelectedIndex
            OnPostNenChanged()
        End Sub

        Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            If OnCloseButton() Then Me.Close()
        End Sub

        Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
            OnPrintButton()
        End Sub

        Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
            OnExcelButton()
        End Sub

#Region "派生画面で上書きするもの"
        Protected Overridable Sub ModuleInitialize()
        End Sub
        Protected Overridable Function OnCloseButton() As Boolean
            Return True
        End Function
        Protected Overridable Function OnPreNenChanged() As Boolean
            Return True
        End Function
        Protected Overridable Sub OnPostNenChanged()
        End Sub
        Protected Overridable Sub ProcSearch(Reason As ComHimaFormB.画面表示理由, ParamArray params() As Object)
        End Sub
        Protected Overridable Sub OnPrintButton()
        End Sub
        Protected Overridable Sub OnExcelButton()
        End Sub
#End Region
    End Class

#End Region

#Region "ダイアログの基底"

    Public Class ComHimaSubForm
        Public Enum タイトルカラー
            変更不可
        End Enum
    End Class

    ''' <summary>下に OK・キャンセルのボタンを持つダイアログ</summary>
    Public Class ComHimaSubFormA
        Inherits Form

        Public WithEvents pnlBottom As Panel
        Public WithEvents btnOK As Button
        Public WithEvents btnClose As Button

        Public Property TitleBackColor As ComHimaSubForm.タイトルカラー

        Public Property TitleString As String
            Get
                Return Me.Text
            End Get
            Set(value As String)
                Me.Text = value
            End Set
        End Property

        Public Sub New()
            pnlBottom = New Panel With {.Dock = DockStyle.Bottom, .Height = 63}
            btnOK = New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Size = New Size(120, 32), .Location = New Point(124, 17)}
            btnClose = New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Size = New Size(120, 32), .Location = New Point(277, 17)}
            pnlBottom.Controls.AddRange(New Control() {btnOK, btnClose})
            Me.Controls.Add(pnlBottom)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnClose
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
        End Sub
    End Class

#End Region

#Region "部品"

    ''' <summary>題名つきの枠（ArrangeValue は並べるときの間隔）</summary>
    Public Class ComHimaSubPanel
        Inherits Panel

        Public Property ArrangeValue As Integer
        Public Property Title As String

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not String.IsNullOrEmpty(Title) Then
                TextRenderer.DrawText(e.Graphics, Title, Me.Font, New Point(Padding.Left, 6), Color.DimGray)
            End If
        End Sub
    End Class

    ''' <summary>絵のボタン：Caption、無ければ ImageName を文字で出す</summary>
    Public Class ComHimaButton
        Inherits ContainerControl

        Private _caption As String = ""
        Private _image As String = ""

        Public Property CaptionPosition As Integer

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Invalidate()
            End Set
        End Property

        Public Property ImageName As String
            Get
                Return _image
            End Get
            Set(value As String)
                _image = value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.StandardClick, True)
            Me.Cursor = Cursors.Hand
        End Sub

        ''' <summary>プログラムからの押下（テスト用）</summary>
        Public Sub PerformClick()
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim s As String = If(_caption <> "", _caption, _image.Replace("B_", "").TrimEnd("0123456789".ToCharArray()))
            ControlPaint.DrawButton(e.Graphics, ClientRectangle, ButtonState.Normal)
            TextRenderer.DrawText(e.Graphics, s, Me.Font, ClientRectangle, SystemColors.ControlText,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
        End Sub
    End Class

    Public Class ComCheckBox
        Inherits CheckBox
    End Class

    Public Class ComRadioButton
        Inherits RadioButton
    End Class

    Public Class ComButton
        Inherits Button
    End Class

    ''' <summary>先頭空白行の有無（FirstBrank）と値（Value）を持つコンボ</summary>
    Public Class ComComboBox
        Inherits ComboBox

        Public Property FirstBrank As Boolean
        Public Property Value As String
    End Class

#End Region

End Namespace
