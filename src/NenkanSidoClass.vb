' Lays out and paints the cells of a report grid. NenkanSidoUtility draws cell text with GDI+,
' choosing alignment per cell kind and shrinking the font for some kinds until the text fits. It
' also renders small colour bitmaps, split into triangles or vertical bands according to the
' shared P_色付けパターン setting. GetLines wraps text to a pixel width by measuring one character at a
' time. DIC_PR_内容項目別 keeps one PR_内容項目別 per subject entry, keyed by SeqNo, and builds the
' separator lines once in its constructor; each later Print call fills the text boxes for one row
' and stretches those lines to the row height, so the constructor must run first.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic

Public Class NenkanSidoUtility

    ''' <summary>
    ''' Inserts a CRLF between each pair of characters so the text prints as a vertical column, one
    ''' character per line; "ABC" becomes A, CRLF, B, CRLF, C, and an empty string stays empty.
    ''' </summary>
    Public Shared Function TateString(ByVal strText As String) As String

        Dim str As String = String.Empty

        For ii As Integer = 0 To strText.Length - 1
            ' The break goes before every character except the first, so the result has no leading
            ' or trailing line break.
            If ii <> 0 Then str &= vbCrLf
            str &= strText(ii)
        Next


        Return str
    End Function


    ''' <summary>
    ''' Selects the layout rule used inside DrawString; each member has its own Case branch there,
    ''' except 月 and その他, which share one centred layout.
    ''' </summary>
    Enum TextType
        科目
        月
        単元
        行事予定
        道徳
        単元追加
        標準時数なし
        その他
        時数合計
    End Enum

    ''' <summary>
    ''' Draws strText into rectangle r in colour c, using nf when it is given and N_KAMOKUF
    ''' otherwise. prmType decides the alignment, whether the text is stacked vertically, and
    ''' whether the font shrinks to fit. Because Graphics.DrawString receives r as a layout
    ''' rectangle, text that still does not fit is wrapped and clipped to r.
    ''' </summary>
    Public Shared Sub DrawString(ByVal g As Graphics, ByVal r As Rectangle, ByVal c As Color, ByVal strText As String, ByVal prmType As TextType, Optional ByVal nf As Font = Nothing)

        Dim thisText As String = strText
        ' The shrink loops below always rebuild the font from N_KAMOKUF's family, so a passed-in
        ' nf contributes only the starting size there.
        Dim thisFont As Font = N_KAMOKUF

        If nf IsNot Nothing Then thisFont = nf

        Dim sf As StringFormat = New StringFormat

        Select Case prmType
            Case TextType.科目         ' 科目(行名)の場合

                ' Row headers are always stacked vertically and centred both ways, with no size
                ' fitting.
                thisText = TateString(strText)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

            Case TextType.単元         ' 単元名の場合

                ' A four-character probe picks the layout. If four full-width characters fit
                ' across r, the name is drawn horizontally and centred, wrapping as needed;
                ' otherwise the cell counts as narrow and the name is stacked vertically from the
                ' top.
                Dim s As SizeF = g.MeasureString("ああああ", thisFont)
                If s.Width <= r.Width Then
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                Else
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Near

                    thisText = TateString(strText)
                    s = g.MeasureString(thisText, thisFont)

                    ' The font shrinks only when the stacked text overflows r in width or in
                    ' height.
                    If s.Width > r.Width OrElse s.Height > r.Height Then

                        ' Starts 0.5 pt below the current size and steps down 0.5 pt until the
                        ' text fits or the minimum is reached. Starting at 10 with P_最小フォントサイズ 8,
                        ' sizes 9.5, 9, 8.5 and 8 are tried, and 8 is kept even if it still
                        ' overflows.
                        Dim fsize As Single = thisFont.Size - 0.5

                        While (True)
                            thisFont = New Font(N_KAMOKUF.FontFamily, fsize)

                            s = g.MeasureString(thisText, thisFont)

                            ' デフォルトの大きさより小さくならないように設定
                            If s.Width <= r.Width AndAlso s.Height <= r.Height Then Exit While
                            ' The minimum is checked after the fit test, so the minimum size
                            ' itself is measured once before the loop stops; a starting size
                            ' already at or below the minimum tries one size only.
                            If fsize <= P_最小フォントサイズ Then Exit While

                            '  縦幅が収まらない場合には、すこしフォントを小さくする
                            fsize = fsize - 0.5
                        End While
                    End If
                End If

            Case TextType.行事予定         ' 行事予定の場合

                ' Anchored top-left so multi-line event text reads downward from the first line.
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Near

            Case TextType.道徳

                ' Unlike 単元, the text stays horizontal here and only its width is fitted: the font
                ' shrinks in the same 0.5 pt steps until the text fits across r or reaches
                ' P_最小フォントサイズ. Height is never checked.
                Dim s As SizeF = g.MeasureString(thisText, thisFont)
                If s.Width > r.Width Then
                    Dim fsize As Single = thisFont.Size - 0.5

                    While (True)
                        thisFont = New Font(N_KAMOKUF.FontFamily, fsize)

                        s = g.MeasureString(thisText, thisFont)
                        ' デフォルトの大きさより小さくならないように設定
                        If s.Width <= r.Width Then Exit While
                        If fsize <= P_最小フォントサイズ Then Exit While
                        '  横幅が収まらない場合には、すこしフォントを小さくする
                        fsize = fsize - 0.5
                    End While
                End If

                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center

            Case TextType.単元追加         ' 単元行の追加の場合

                ' Keeps the current family and size and only adds bold; 単元追加 and 標準時数なし differ
                ' only in horizontal alignment.
                thisFont = New Font(thisFont.FontFamily, thisFont.Size, FontStyle.Bold)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

            Case TextType.標準時数なし         ' 標準時数なしの場合

                thisFont = New Font(thisFont.FontFamily, thisFont.Size, FontStyle.Bold)
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center

            Case TextType.月, TextType.その他

                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

            Case TextType.時数合計
                ' 時数合計 ignores any nf passed in and always uses N_JISUUF.
                thisFont = N_JISUUF
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

        End Select

        g.DrawString(thisText, thisFont, New SolidBrush(c), r, sf)

    End Sub


    ''' <summary>
    ''' Returns a new intW by intH bitmap that the caller owns. The background is white and the
    ''' lstColor colours are painted in the layout chosen by P_色付けパターン: 0 gives triangles and 1
    ''' gives vertical bands. Any other pattern value leaves the bitmap plain white. When blnPrint
    ''' is False, black divider lines and a border are added for display; when it is True they are
    ''' left out.
    ''' </summary>
    Public Shared Function PrintColorImage( _
            ByVal intW As Integer, _
            ByVal intH As Integer, _
            ByVal blnPrint As Boolean, _
            ByVal lstColor As List(Of Color)) As Bitmap

        Dim img As New Bitmap(intW, intH)

        Using g As Graphics = Graphics.FromImage(img)

            ' The white fill comes first so that areas no pattern covers, such as the empty-list
            ' case or an unfilled triangle, show as white rather than as the transparent default
            ' of a new Bitmap.
            g.FillRectangle(New SolidBrush(Color.White), New Rectangle(0, 0, intW, intH))

            Select Case P_色付けパターン
                Case 0 ' ×状
                    PatternCross(g, lstColor, intW, intH, blnPrint)
                Case 1 ' 横に２分割
                    PatternVertical(g, lstColor, intW, intH, blnPrint)
            End Select

        End Using

        Return img

    End Function

    ''' <summary>
    ''' Builds the colour list from four on/off flags and then paints exactly as the list overload
    ''' does.
    ''' </summary>
    Public Shared Function PrintColorImage( _
            ByVal intW As Integer, _
            ByVal intH As Integer, _
            ByVal blnPrint As Boolean, _
            ByVal blnFlag1 As Boolean, _
            ByVal blnFlag2 As Boolean, _
            ByVal blnFlag3 As Boolean, _
            ByVal blnFlag4 As Boolean) As Bitmap

        Dim totalList As New List(Of Color)
        Dim cnt As Integer = 0

        ' cnt advances for every flag, set or not, so flag n always takes P_ColorTable(n - 1).
        ' Flags True, False, True, False give table entries 0 and 2.
        For Each f As Boolean In New Boolean() {blnFlag1, blnFlag2, blnFlag3, blnFlag4}
            If f Then totalList.Add(P_ColorTable(cnt))
            cnt += 1
        Next

        ' ３層のときは、×状に描くので
        If totalList.Count = 3 AndAlso P_色付けパターン = 0 Then
            ' Exactly one of these four checks fires, restoring four slots so each flag keeps its
            ' own triangle. For flags True, False, True, True the list [c0, c2, c3] becomes [c0,
            ' White, c2, c3], which leaves the bottom triangle white.
            If blnFlag1 = False Then totalList.Insert(0, Color.White)
            If blnFlag2 = False Then totalList.Insert(1, Color.White)
            If blnFlag3 = False Then totalList.Insert(2, Color.White)
            If blnFlag4 = False Then totalList.Add(Color.White)
        End If

        Dim img As New Bitmap(intW, intH)

        Using g As Graphics = Graphics.FromImage(img)

            g.FillRectangle(New SolidBrush(Color.White), New Rectangle(0, 0, intW, intH))

            Select Case P_色付けパターン
                Case 0 ' ×状
                    PatternCross(g, totalList, intW, intH, blnPrint)
                Case 1 ' 横に２分割
                    PatternVertical(g, totalList, intW, intH, blnPrint)
            End Select

        End Using


        Return img

    End Function
    ''' <summary>
    ''' Splits the bitmap along its diagonals. One colour fills the whole area. Two colours split
    ''' along the top-left to bottom-right diagonal. Three or more fill the top, bottom, left and
    ''' right triangles, which meet at the centre, in list order.
    ''' </summary>
    Private Shared Sub PatternCross(ByVal g As Graphics, ByVal lstColor As List(Of Color), ByVal intW As Integer, ByVal intH As Integer, ByVal blnPrint As Boolean)

        Select Case lstColor.Count

            Case 0
                ' 描くものなし

            Case 1
                ' １層の場合の色の和の計算
                g.FillRectangle(New SolidBrush(lstColor(0)), New Rectangle(0, 0, intW, intH))

            Case 2

                ' ２層の場合の描画


                ' 描く座標配列 左下と右上のパスを用意する
                Dim gpH1 As New GraphicsPath
                Dim gpH2 As New GraphicsPath

                ' 左下を描く
                gpH1.AddLine(0, 0, intW - 1, intH - 1)
                gpH1.AddLine(intW - 1, intH - 1, 0, intH - 1)
                gpH1.AddLine(0, intH - 1, 0, 0)
                gpH1.CloseAllFigures()

                ' 右上を描く
                gpH2.AddLine(0, 0, intW - 1, 0)
                gpH2.AddLine(intW - 1, 0, intW - 1, intH - 1)
                gpH2.AddLine(intW - 1, intH - 1, 0, 0)
                gpH2.CloseAllFigures()

                ' The second colour fills the lower-left triangle and the first colour the
                ' upper-right one. Coordinates end at intW - 1 and intH - 1 so the edges fall on
                ' the last pixel column and row.
                g.FillPath(New SolidBrush(lstColor(1)), gpH1)
                g.FillPath(New SolidBrush(lstColor(0)), gpH2)

                '  線を描く場合
                If Not blnPrint Then g.DrawLine(New Pen(Color.Black), 0, 0, intW - 1, intH - 1)

            ' This branch reads up to four entries; with three the right triangle stays white, and
            ' any beyond the fourth are ignored.
            Case Else


                ' ３層以上の場合の実装
                Dim iW As Integer = CInt(intW / 2)
                ' The centre point comes from CInt, which uses banker's rounding: for intW 25,
                ' 12.5 becomes 12, while for 27, 13.5 becomes 14.
                Dim iH As Integer = CInt(intH / 2)

                ' 描く座標配列を用意する
                Dim gpH1 As New GraphicsPath
                Dim gpH2 As New GraphicsPath
                Dim gpH3 As New GraphicsPath
                Dim gpH4 As New GraphicsPath

                ' 上を描く
                gpH1.AddLine(0, 0, intW - 1, 0)
                gpH1.AddLine(intW - 1, 0, iW, iH)
                gpH1.AddLine(iW, iH, 0, 0)
                gpH1.CloseAllFigures()

                ' 下を描く
                gpH2.AddLine(iW, iH, intW - 1, intH - 1)
                gpH2.AddLine(intW - 1, intH - 1, 0, intH - 1)
                gpH2.AddLine(0, intH - 1, iW, iH)
                gpH2.CloseAllFigures()

                ' 左を描く
                gpH3.AddLine(0, 0, iW, iH)
                gpH3.AddLine(iW, iH, 0, intH - 1)
                gpH3.AddLine(0, intH - 1, 0, 0)
                gpH3.CloseAllFigures()

                ' 右を描く
                gpH4.AddLine(iW, iH, intW - 1, 0)
                gpH4.AddLine(intW - 1, 0, intW - 1, intH - 1)
                gpH4.AddLine(intW - 1, intH - 1, iW, iH)
                gpH4.CloseAllFigures()

                ' The fill order top, bottom, left, right matches list indices 0 to 3, and the
                ' White insertion in the flag overload depends on that mapping.
                g.FillPath(New SolidBrush(lstColor(0)), gpH1)
                g.FillPath(New SolidBrush(lstColor(1)), gpH2)
                g.FillPath(New SolidBrush(lstColor(2)), gpH3)
                If lstColor.Count > 3 Then g.FillPath(New SolidBrush(lstColor(3)), gpH4)

                '  線を描く場合
                If Not blnPrint Then
                    g.DrawLine(New Pen(Color.Black), 0, 0, intW - 1, intH - 1)
                    g.DrawLine(New Pen(Color.Black), intW - 1, 0, 0, intH - 1)
                End If


        End Select

        ' The border stops at intW - 1 and intH - 1 because DrawRectangle outlines one pixel past
        ' the given width and height; using the full size would push the right and bottom edges
        ' outside the bitmap.
        If Not blnPrint Then
            g.DrawRectangle(New Pen(Color.Black), New Rectangle(0, 0, intW - 1, intH - 1))
        End If

    End Sub

    ''' <summary>
    ''' Splits the bitmap into vertical bands, one per colour up to four. Each band gets the floored
    ''' share of the width, and the last band also takes the remainder.
    ''' </summary>
    Private Shared Sub PatternVertical(ByVal g As Graphics, ByVal lstColor As List(Of Color), ByVal intW As Integer, ByVal intH As Integer, ByVal blnPrint As Boolean)

        Select Case lstColor.Count

            Case 0
                ' 描くものなし

            Case 1
                ' １層の場合の色の和の計算
                g.FillRectangle(New SolidBrush(lstColor(0)), New Rectangle(0, 0, intW, intH))

            Case 2

                ' ２層の場合の描画
                Dim intW1 As Integer = CInt(Math.Floor(intW / 2))
                ' For intW 25 the widths are 12 and 13, so the right half gets the extra pixel.
                Dim intW2 As Integer = intW - intW1

                Dim gpH1 As New GraphicsPath
                Dim gpH2 As New GraphicsPath
                gpH1.AddRectangle(New Rectangle(0, 0, intW1, intH))
                gpH2.AddRectangle(New Rectangle(intW1, 0, intW2, intH))
                g.FillPath(New SolidBrush(lstColor(0)), gpH1)
                g.FillPath(New SolidBrush(lstColor(1)), gpH2)

                '  線を描く場合
                If Not blnPrint Then g.DrawLine(New Pen(Color.Black), intW1, 0, intW1, intH - 1)

            Case 3

                ' ３層の場合の描画
                Dim intW1 As Integer = CInt(Math.Floor(intW / 3))
                Dim intW2 As Integer = CInt(Math.Floor(intW / 3))
                ' For intW 25 the widths are 8, 8 and 9.
                Dim intW3 As Integer = intW - intW1 - intW2

                ' 描く座標配列を用意する
                Dim gpH1 As New GraphicsPath
                Dim gpH2 As New GraphicsPath
                Dim gpH3 As New GraphicsPath

                gpH1.AddRectangle(New Rectangle(0, 0, intW1, intH))
                gpH2.AddRectangle(New Rectangle(intW1, 0, intW2, intH))
                gpH3.AddRectangle(New Rectangle(intW1 + intW2, 0, intW3, intH))
                g.FillPath(New SolidBrush(lstColor(0)), gpH1)
                g.FillPath(New SolidBrush(lstColor(1)), gpH2)
                g.FillPath(New SolidBrush(lstColor(2)), gpH3)

                '  線を描く場合
                If Not blnPrint Then
                    g.DrawLine(New Pen(Color.Black), intW1, 0, intW1, intH - 1)
                    g.DrawLine(New Pen(Color.Black), intW1 + intW2, 0, intW1 + intW2, intH - 1)
                End If

            ' Four or more colours use four bands, and entries past the fourth are not drawn. For
            ' intW 25 the widths are 6, 6, 6 and 7.
            Case Else


                ' ４層以上の場合の描画
                Dim intW1 As Integer = CInt(Math.Floor(intW / 4))
                Dim intW2 As Integer = CInt(Math.Floor(intW / 4))
                Dim intW3 As Integer = CInt(Math.Floor(intW / 4))
                Dim intW4 As Integer = intW - intW1 - intW2 - intW3

                ' 描く座標配列を用意する
                Dim gpH1 As New GraphicsPath
                Dim gpH2 As New GraphicsPath
                Dim gpH3 As New GraphicsPath
                Dim gpH4 As New GraphicsPath

                gpH1.AddRectangle(New Rectangle(0, 0, intW1, intH))
                gpH2.AddRectangle(New Rectangle(intW1, 0, intW2, intH))
                gpH3.AddRectangle(New Rectangle(intW1 + intW2, 0, intW3, intH))
                gpH4.AddRectangle(New Rectangle(intW1 + intW2 + intW3, 0, intW4, intH))
                g.FillPath(New SolidBrush(lstColor(0)), gpH1)
                g.FillPath(New SolidBrush(lstColor(1)), gpH2)
                g.FillPath(New SolidBrush(lstColor(2)), gpH3)
                g.FillPath(New SolidBrush(lstColor(3)), gpH4)

                '  線を描く場合
                If Not blnPrint Then
                    g.DrawLine(New Pen(Color.Black), intW1, 0, intW1, intH - 1)
                    g.DrawLine(New Pen(Color.Black), intW1 + intW2, 0, intW1 + intW2, intH - 1)
                    g.DrawLine(New Pen(Color.Black), intW1 + intW2 + intW3, 0, intW1 + intW2 + intW3, intH - 1)
                End If

        End Select

        If Not blnPrint Then
            g.DrawRectangle(New Pen(Color.Black), New Rectangle(0, 0, intW - 1, intH - 1))
        End If

    End Sub


    ''' <summary>
    ''' Wraps strText into lines no wider than w, as measured with g and f. Each CR starts a new
    ''' paragraph. Within a paragraph, characters are appended one at a time, and a new line starts
    ''' just before the character that would push the measured width past w. Breaks can fall between
    ''' any two characters, not only at spaces. Empty paragraphs add no line, so blank input lines
    ''' disappear from the result.
    ''' </summary>
    Public Shared Function GetLines(ByVal g As Graphics, ByVal f As Font, ByVal strText As String, ByVal w As Integer) As List(Of String)

        Dim lst As New List(Of String)
        ' 改行で分割
        Dim ss As String() = strText.Split(New Char() {vbCr})

        Dim str As String

        For Each s As String In ss

            ' Splitting on CR leaves the LF of each CRLF at the start of the next piece, so both
            ' characters are stripped here; a lone LF is removed without starting a new line.
            s = s.Replace(vbCr, "").Replace(vbLf, "")

            str = String.Empty
            For ii As Integer = 0 To s.Length - 1

                ' The measurement includes the candidate character, so the character that
                ' overflows becomes the first character of the next line.
                Dim sf As SizeF = g.MeasureString(str & s(ii), f)

                If sf.Width > w Then
                    lst.Add(str)
                    str = String.Empty
                End If

                str &= s(ii)
            Next

            If Not String.IsNullOrEmpty(str) Then lst.Add(str)

        Next

        Return lst

    End Function

End Class


''' <summary>
''' Maps each subject SeqNo to its PR_内容項目別 and holds the separator lines for one report section.
''' _lstX and _lstF are parallel lists of x positions and line styles (0 solid, 2 dotted), read in
''' step by both the constructor and DrawLine.
''' </summary>
Public Class DIC_PR_内容項目別
    Inherits Dictionary(Of Integer, PR_内容項目別)

    ''' <summary>
    ''' These are created once with zero height; Print stretches them to each row's height.
    ''' </summary>
    Private _LineV As New List(Of GrapeCity.ActiveReports.SectionReportModel.Line)
    Private _LineH As GrapeCity.ActiveReports.SectionReportModel.Line
    Private _lstX As New List(Of Single)
    Private _lstF As New List(Of Integer)

    ''' <summary>
    ''' Creates one PR_内容項目別 per entry keyed by SeqNo, so a duplicate SeqNo makes Dictionary.Add
    ''' throw. It then records solid lines at 0 and at the first entry's PrintX, dotted lines before
    ''' each later entry, and a solid line at PrintX2. lstKamoku(0) is read unconditionally, so the
    ''' list needs at least one entry.
    ''' </summary>
    Public Sub New(ByVal secControls As GrapeCity.ActiveReports.SectionReportModel.ControlCollection, ByVal lstKamoku As LIST_KAMOKU)

        For Each DAT As WK_KAMOKU In lstKamoku

            Dim pr As New PR_内容項目別(secControls, DAT)
            MyBase.Add(DAT.SeqNo, pr)

        Next

        _lstX.Add(0)
        _lstF.Add(0)

        _lstX.Add(lstKamoku(0).PrintX)
        _lstF.Add(0)

        ' 科目が総合の場合、上限の目標の左を２重線にする
        If lstKamoku(0).SubjectCd = 11 Then
            If lstKamoku.Count > 1 Then
                _lstX.Add(lstKamoku(1).PrintX)
                _lstF.Add(0)
                _lstX.Add(lstKamoku(1).PrintX + P_２重線間隔)
                _lstF.Add(0)
            End If
        Else
            If lstKamoku.Count > 1 Then
                _lstX.Add(lstKamoku(1).PrintX)
                _lstF.Add(2)
            End If
        End If

        For ii As Integer = 2 To lstKamoku.Count - 1
            _lstX.Add(lstKamoku(ii).PrintX)
            _lstF.Add(2)
        Next

        _lstX.Add(lstKamoku.PrintX2)
        _lstF.Add(0)

        ' Each recorded position becomes a zero-height line at y 0, and Print later sets its Y2.
        For ii As Integer = 0 To _lstX.Count - 1

            Select Case _lstF(ii)
                Case 0
                    _LineV.Add(ReportUnility.CreateLine(secControls, _lstX(ii), 0, _lstX(ii), 0, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Solid))
                Case 2
                    _LineV.Add(ReportUnility.CreateLine(secControls, _lstX(ii), 0, _lstX(ii), 0, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Dot))
            End Select

        Next

        _LineH = ReportUnility.CreateLine(secControls, 0, 0, lstKamoku.PrintX2, 0, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Solid)

    End Sub

    ''' <summary>
    ''' Drops the references to the lines and text boxes and empties the dictionary. _lstX and _lstF
    ''' are kept, so DrawLine still draws the same column positions afterwards.
    ''' </summary>
    Public Sub ClearData()

        _LineH = Nothing
        _LineV.Clear()

        For Each pr As PR_内容項目別 In Me.Values

            pr.Tbx = Nothing

        Next

        MyBase.Clear()

    End Sub

    ''' <summary>
    ''' Creates new vertical lines from sngY1 to sngY2 at every recorded x, in the recorded styles.
    ''' The returned lines are not kept, so Print does not resize them.
    ''' </summary>
    Public Sub DrawLine(ByVal secControls As GrapeCity.ActiveReports.SectionReportModel.ControlCollection, ByVal sngY1 As Single, ByVal sngY2 As Single)

        For ii As Integer = 0 To _lstX.Count - 1

            Select Case _lstF(ii)
                Case 0
                    ReportUnility.CreateLine(secControls, _lstX(ii), sngY1, _lstX(ii), sngY2, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Solid)
                Case 1
                    ReportUnility.CreateLine(secControls, _lstX(ii) - P_２重線間隔 / 2, sngY1, _lstX(ii) - P_２重線間隔 / 2, sngY2, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Solid)
                    ReportUnility.CreateLine(secControls, _lstX(ii) + P_２重線間隔 / 2, sngY1, _lstX(ii) + P_２重線間隔 / 2, sngY2, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Solid)
                Case 2
                    ReportUnility.CreateLine(secControls, _lstX(ii), sngY1, _lstX(ii), sngY2, GrapeCity.ActiveReports.SectionReportModel.LineStyle.Dot)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Blanks and hides every text box; Print makes visible again each box it fills.
    ''' </summary>
    Public Sub Unvisible()

        For Each pr As PR_内容項目別 In Me.Values

            pr.Tbx.Text = String.Empty
            pr.Tbx.Visible = False

        Next

    End Sub

    ''' <summary>
    ''' Lays out one row. Each listed subject's text box gets its font, text, x position, width and
    ''' the row height DAT.PrintH; a SeqNo missing from the dictionary makes Item throw. The method
    ''' returns the height to advance, so PrintH 20 with P_線の半分 0.5 returns 20.5.
    ''' </summary>
    Public Function Print(ByVal DAT As WK_DOTOKU, ByVal lstKamoku As LIST_KAMOKU) As Single
        For Each dat2 As WK_KAMOKU In lstKamoku


            Dim ctl As PR_内容項目別 = MyBase.Item(dat2.SeqNo)

            ctl.Tbx.Font = DAT.PrintFont(dat2.SeqNo)
            ctl.Tbx.Text = dat2.TangenText(DAT.ID)
            ctl.Tbx.Left = dat2.PrintX
            ctl.Tbx.Width = dat2.PrintW

            ctl.Tbx.Height = DAT.PrintH

            ctl.Tbx.Visible = True

        Next

        ' Only Y2 changes; the lines already start at y 0 from the constructor, so they now span
        ' the whole row.
        For Each v As GrapeCity.ActiveReports.SectionReportModel.Line In _LineV

            v.Y2 = DAT.PrintH

        Next

        _LineH.Y1 = DAT.PrintH
        _LineH.Y2 = DAT.PrintH

        Return DAT.PrintH + P_線の半分

    End Function

End Class
