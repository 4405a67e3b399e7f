' Stand-in for the suite's report engine (GrapeCity ActiveReports, section reports): a plain engine that
' stacks sections on A3 landscape pages (sizes in inches), snapshots their visible controls, draws them
' with System.Drawing, shows the pages in a print preview and saves them as PNG.
Imports System.Drawing.Drawing2D

Namespace GrapeCity.ActiveReports.Document.Section
    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    Public Enum VerticalTextAlignment
        Top
        Middle
    End Enum
End Namespace

Namespace GrapeCity.ActiveReports.SectionReportModel
    Public Enum LineStyle
        Solid
        Dot
    End Enum

    ''' <summary>帳票部品の基底（位置と大きさはインチ）</summary>
    Public MustInherit Class ReportControl
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True

        ''' <summary>s = 1インチの画素数（GDI+ の文字はインチ単位の描画が不確かなので画素で描く）</summary>
        Public MustOverride Sub Draw(g As Graphics, s As Single)

        ''' <summary>今の状態の写しを dy 下げて返す</summary>
        Friend Overridable Function Snapshot(dy As Single) As ReportControl
            Dim c As ReportControl = CType(MemberwiseClone(), ReportControl)
            c.Top += dy
            Return c
        End Function

        Protected Function Rect(s As Single) As RectangleF
            Return New RectangleF(Left * s, Top * s, Width * s, Height * s)
        End Function
    End Class

    Public Class ControlCollection
        Inherits List(Of ReportControl)

        ''' <summary>同じ部品は１度だけ持つ</summary>
        Public Shadows Sub Add(c As ReportControl)
            If Not Contains(c) Then MyBase.Add(c)
        End Sub
    End Class

    Public Class Line
        Inherits ReportControl
        Public Property X1 As Single
        Public Property Y1 As Single
        Public Property X2 As Single
        Public Property Y2 As Single
        Public Property LineStyle As LineStyle = LineStyle.Solid

        Public Overrides Sub Draw(g As Graphics, s As Single)
            Using p As New Pen(Color.Black, s / 100)
                If LineStyle = LineStyle.Dot Then p.DashStyle = DashStyle.Dot
                g.DrawLine(p, X1 * s, Y1 * s, X2 * s, Y2 * s)
            End Using
        End Sub

        Friend Overrides Function Snapshot(dy As Single) As ReportControl
            Dim c As Line = CType(MyBase.Snapshot(dy), Line)
            c.Y1 += dy
            c.Y2 += dy
            Return c
        End Function
    End Class

    Public Class TextBox
        Inherits ReportControl
        Public Property Text As String = ""
        Public Property Font As Font = New Font("ＭＳ ゴシック", 9)
        ''' <summary>余白（1/100インチ）</summary>
        Public Property Padding As Padding
        Public Property Alignment As Document.Section.TextAlignment = Document.Section.TextAlignment.Left
        Public Property VerticalAlignment As Document.Section.VerticalTextAlignment = Document.Section.VerticalTextAlignment.Top
        Public Property ShrinkToFit As Boolean
        Public Property BackColor As Color = Color.Transparent
        Public Property ForeColor As Color = Color.Black

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(v As Object)
                Text = If(v Is Nothing, "", v.ToString())
            End Set
        End Property

        Public Overrides Sub Draw(g As Graphics, s As Single)
            If BackColor.A > 0 Then g.FillRectangle(New SolidBrush(BackColor), Rect(s))
            If String.IsNullOrEmpty(Text) Then Return
            Dim r As New RectangleF((Left + Padding.Left / 100.0F) * s, (Top + Padding.Top / 100.0F) * s,
                                    (Width - Padding.Horizontal / 100.0F) * s, (Height - Padding.Vertical / 100.0F) * s)
            Dim sf As New StringFormat
            sf.Alignment = CType(Alignment, StringAlignment)
            sf.LineAlignment = If(VerticalAlignment = Document.Section.VerticalTextAlignment.Middle, StringAlignment.Center, StringAlignment.Near)
            Dim f As Font = Font
            ' 縮小して全体を表示：入るまで0.5ptずつ小さく
            Do While ShrinkToFit AndAlso f.Size > 4
                Dim z As SizeF = g.MeasureString(Text, f, New SizeF(r.Width, 100000), sf)
                If z.Width <= r.Width + 1 AndAlso z.Height <= r.Height + 1 Then Exit Do
                f = New Font(f.FontFamily, f.Size - 0.5F, f.Style)
            Loop
            Dim st As GraphicsState = g.Save()
            g.SetClip(Rect(s))
            g.DrawString(Text, f, New SolidBrush(ForeColor), r, sf)
            g.Restore(st)
        End Sub
    End Class

    ''' <summary>選択範囲ごとに色を付けられる文字枠（折り返して描く）</summary>
    Public Class RichTextBox
        Inherits ReportControl
        Private _Text As String = ""
        Private _Colors As New List(Of Color)
        Public Property Font As Font = New Font("ＭＳ ゴシック", 9)
        Public Property CanGrow As Boolean = True
        Public Property SelectionStart As Integer
        Public Property SelectionLength As Integer

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(v As String)
                _Text = If(v, "")
                _Colors = Enumerable.Repeat(Color.Black, _Text.Length).ToList()
            End Set
        End Property

        ''' <summary>
        ''' In this stub, setting the selection font replaces the font of the whole text and ignores
        ''' SelectionStart and SelectionLength, whereas a rich text box applies it only to the
        ''' selected range.
        ''' </summary>
        Public WriteOnly Property SelectionFont As Font
            Set(v As Font)
                Font = v
            End Set
        End Property

        Public WriteOnly Property SelectionColor As Color
            Set(v As Color)
                For i As Integer = SelectionStart To Math.Min(SelectionStart + SelectionLength, _Text.Length) - 1
                    _Colors(i) = v
                Next
            End Set
        End Property

        ''' <summary>i 文字目の色</summary>
        Public Function CharColor(i As Integer) As Color
            Return _Colors(i)
        End Function

        Friend Overrides Function Snapshot(dy As Single) As ReportControl
            Dim c As RichTextBox = CType(MyBase.Snapshot(dy), RichTextBox)
            c._Colors = New List(Of Color)(_Colors)
            Return c
        End Function

        Public Overrides Sub Draw(g As Graphics, s As Single)
            Dim sf As StringFormat = StringFormat.GenericTypographic
            Dim lh As Single = Font.GetHeight(g)
            Dim x0 As Single = Left * s, x1 As Single = (Left + Width) * s
            Dim x As Single = x0, y As Single = Top * s
            Dim st As GraphicsState = g.Save()
            g.SetClip(Rect(s))
            For i As Integer = 0 To _Text.Length - 1
                Dim ch As Char = _Text(i)
                If ch = vbCr Then Continue For
                If ch = vbLf Then
                    x = x0 : y += lh : Continue For
                End If
                Dim w As Single = g.MeasureString(ch, Font, 1000, sf).Width
                If ch = " "c OrElse ch = "　"c Then w = Math.Max(w, Font.Size / 72.0F * s * If(ch = " "c, 0.5F, 1.0F))
                If x + w > x1 AndAlso x > x0 Then
                    x = x0 : y += lh
                End If
                g.DrawString(ch, Font, New SolidBrush(_Colors(i)), x, y, sf)
                x += w
            Next
            g.Restore(st)
        End Sub
    End Class

    ''' <summary>画像（枠に収まるよう縦横比を保って拡大縮小）</summary>
    Public Class Picture
        Inherits ReportControl
        Public Property Image As Image

        Public Overrides Sub Draw(g As Graphics, s As Single)
            Dim k As Single = Math.Min(Width / Image.Width, Height / Image.Height) * s
            g.DrawImage(Image, Left * s, Top * s, Image.Width * k, Image.Height * k)
        End Sub
    End Class

    ''' <summary>帳票の一区画：部品と高さ</summary>
    Public Class Section
        Public ReadOnly Property Controls As New ControlCollection
        Public Property Height As Single
    End Class
End Namespace

Namespace GrapeCity.ActiveReports
    ''' <summary>
    ''' セクション帳票：PrintSection で区画の今の内容をページに積み、入らなければ改ページして
    ''' ページヘッダーを先に置く。ページは部品の写しの一覧。
    ''' </summary>
    Public Class SectionReport
        Public Property PaperWidth As Single = 420 / 25.4F
        Public Property PaperHeight As Single = 297 / 25.4F
        Public Property Margin As Single = 5 / 25.4F
        Public Property PrintHeight As Single = 287 / 25.4F
        Public Property Title As String = ""
        Public ReadOnly Property PageHeader As New SectionReportModel.Section
        Public ReadOnly Property Pages As New List(Of List(Of SectionReportModel.ReportControl))
        Private _Y As Single

        Public Sub PrintSection(sec As SectionReportModel.Section)
            If Pages.Count = 0 OrElse (_Y + sec.Height > PrintHeight AndAlso _Y > PageHeader.Height) Then NewPage()
            Put(sec, _Y)
            _Y += sec.Height
        End Sub

        Private Sub NewPage()
            Pages.Add(New List(Of SectionReportModel.ReportControl))
            Put(PageHeader, 0)
            _Y = PageHeader.Height
        End Sub

        Private Sub Put(sec As SectionReportModel.Section, y As Single)
            For Each c As SectionReportModel.ReportControl In sec.Controls
                If c.Visible Then Pages(Pages.Count - 1).Add(c.Snapshot(y))
            Next
        End Sub

        ''' <summary>ページ i を g に画素単位で描く</summary>
        Public Sub DrawPage(g As Graphics, i As Integer)
            g.PageUnit = GraphicsUnit.Pixel
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            g.TranslateTransform(Margin * g.DpiX, Margin * g.DpiX)
            For Each c As SectionReportModel.ReportControl In Pages(i)
                c.Draw(g, g.DpiX)
            Next
            g.ResetTransform()
        End Sub

        Public Function RenderPage(i As Integer, Optional dpi As Single = 100) As Bitmap
            Dim bmp As New Bitmap(CInt(PaperWidth * dpi), CInt(PaperHeight * dpi))
            bmp.SetResolution(dpi, dpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                DrawPage(g, i)
            End Using
            Return bmp
        End Function

        ''' <summary>全ページを PNG で保存し、ファイル名を返す</summary>
        Public Function SavePng(path As String) As List(Of String)
            Dim files As New List(Of String)
            For i As Integer = 0 To Pages.Count - 1
                files.Add(IO.Path.ChangeExtension(path, Nothing) & "_" & (i + 1) & ".png")
                Using b As Bitmap = RenderPage(i)
                    b.Save(files(i), Imaging.ImageFormat.Png)
                End Using
            Next
            Return files
        End Function

        ''' <summary>
        ''' 印刷プレビュー：ページの画像を表示し、ページ送り・PNG保存ができる
        ''' （Mono の PrintPreviewDialog はプリンターが無いと開けないので自前の画面）
        ''' </summary>
        Public Sub ShowPreview(owner As IWin32Window)
            Dim page As Integer = 0
            Using frm As New Form With {.Text = Title, .StartPosition = FormStartPosition.Manual, .Bounds = Screen.PrimaryScreen.WorkingArea, .ShowInTaskbar = False}
                Dim pnl As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
                Dim pic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(10, 10)}
                Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
                Dim lbl As New Label With {.AutoSize = True, .Margin = New Padding(8, 9, 8, 0)}
                Dim show As Action = Sub()
                                         If pic.Image IsNot Nothing Then pic.Image.Dispose()
                                         pic.Image = RenderPage(page, 80)
                                         lbl.Text = (page + 1) & " / " & Pages.Count & " ページ"
                                     End Sub
                Dim btn As Action(Of String, Action) = Sub(caption, act)
                                                           Dim b As New Button With {.Text = caption, .AutoSize = True}
                                                           AddHandler b.Click, Sub()
                                                                                   act()
                                                                                   If Not frm.IsDisposed Then show()
                                                                               End Sub
                                                           bar.Controls.Add(b)
                                                       End Sub
                btn("PNG保存", Sub()
                                 Using dlg As New SaveFileDialog With {.Filter = "PNG|*.png", .FileName = Title & ".png"}
                                     If dlg.ShowDialog(frm) = DialogResult.OK Then SavePng(dlg.FileName)
                                 End Using
                             End Sub)
                btn("＜", Sub() page = Math.Max(page - 1, 0))
                btn("＞", Sub() page = Math.Min(page + 1, Pages.Count - 1))
                btn("閉じる", Sub() frm.Close())
                bar.Controls.Add(lbl)
                pnl.Controls.Add(pic)
                frm.Controls.AddRange(New Control() {pnl, bar})
                show()
                frm.ShowDialog(owner)
            End Using
        End Sub
    End Class
End Namespace
