Imports ClosedXML.Excel
Imports ComShare.GL
Imports ComTeacher
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' 印刷(F_Print.CreateReport、５つの形式)と Excel 出力(F_Print.Export、２つの形式)を見本データ(1年)で
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' Builds a print dialog for grade 1 with totals on. setup may change the print info before the
    ''' dialog takes it.
    ''' </summary>
    Private Shared Function Dialog(kind As Integer, Optional setup As Action(Of TC_年間指導計画印刷情報) = Nothing) As F_Print
        Dim info As New TC_年間指導計画印刷情報 With {.Nen = 1, .印刷形式 = kind, .合計出力 = True}
        If setup IsNot Nothing Then setup(info)
        Return New F_Print With {.P_SY = ComDB.DBGlobal.G_SY, .P_TCN = clsGlobal.C_TCN, .P_CL = clsGlobal.C_CL, .P_印刷情報 = info, .P_XLSX = New ExcelUtility}
    End Function

    Private Shared Function Boxes(r As SectionReport) As List(Of TextBox)
        ' Gathers text boxes from every page, so a lookup finds content wherever pagination puts
        ' it.
        Return r.Pages.SelectMany(Function(p) p.OfType(Of TextBox)).ToList()
    End Function

    '文字 s のテキストボックス(無ければ例外)
    Private Shared Function Box(r As SectionReport, s As String) As TextBox
        ' First throws if no box has the text, so calling Box on its own asserts presence.
        Return Boxes(r).First(Function(t) t.Text = s)
    End Function

    '同じ行(上端が同じ)で右隣のテキストボックス
    Private Shared Function RightOf(r As SectionReport, t As TextBox) As TextBox
        ' Same row means tops within 0.001. Of the boxes further right, the nearest one is
        ' returned.
        Return Boxes(r).Where(Function(x) Math.Abs(x.Top - t.Top) < 0.001 AndAlso x.Left > t.Left + 0.001).OrderBy(Function(x) x.Left).First()
    End Function

    <Fact>
    Public Sub 月別単元配当表_科目の列に月ごとの単元と時数_合計出力で合計行()
        Using f = TestEnv.OpenForm()
            Dim r = Dialog(1).CreateReport()
            Assert.Single(r.Pages)
            ' The bare Box calls assert that each heading exists.
            For Each s In {"行事予定", "国語", "算数", "道徳", "単元", "時数", "標準時数"}
                Box(r, s)
            Next
            Dim t = Box(r, "ひらがなをかこう")
            ' The unit is placed in the Japanese-language column, at its PrintX to 3 decimal
            ' places.
            Assert.Equal(N_KAMOKU.First(Function(k) k.KamokuNm = "国語").PrintX, t.Left, 3)
            Assert.Equal("20", RightOf(r, t).Text)
            '授業日の無い8月は行が無い
            Assert.Equal(11, Boxes(r).Where(Function(x) x.Text.EndsWith(vbCrLf & "月")).Count())
            Assert.Contains(Boxes(r), Function(x) x.Text.Contains("始業式"))
            Assert.Contains(Boxes(r), Function(x) x.Text.Contains("昭和の日") AndAlso x.ForeColor = Color.Red)
            '合計行は月ごと・科目ごと、合計なしでは無い
            Assert.Equal(11 * 5, Boxes(r).Where(Function(x) x.Text = "合計").Count())
            Dim r2 = Dialog(1, Sub(i) i.合計出力 = False).CreateReport()
            Assert.DoesNotContain(Boxes(r2), Function(x) x.Text = "合計")
        End Using
    End Sub

    <Fact>
    Public Sub 行事覧月横_行が科目で列が月_授業日数ゼロの月は列が無い()
        Using f = TestEnv.OpenForm()
            Dim r = Dialog(2).CreateReport()
            ' TateString turns the heading into its vertical form. x3 is the left edge of the
            ' standard-hours column.
            Dim hd = Box(r, NenkanSidoUtility.TateString("国語")), x3 = Box(r, "標準時数").Left
            '行事予定の後の科目の行にも時数と標準時数の境の縦線
            Assert.Contains(r.Pages(0).OfType(Of Line), Function(l) Math.Abs(l.X1 - x3) < 0.001 AndAlso l.Y1 <= hd.Top + 0.001 AndAlso l.Y2 >= hd.Top + hd.Height - 0.001)
            Dim m4 = Box(r, "4月"), m5 = Box(r, "5月")
            ' Picks the copy of the unit in May's column, at or right of May's left edge.
            Dim t = Boxes(r).First(Function(x) x.Text = "おおきなかぶ" AndAlso x.Left > m5.Left - 0.001)
            Assert.True(t.Left < m5.Left + m5.Width)
            Assert.Equal("10", RightOf(r, t).Text)
            Assert.Contains(Boxes(r), Function(x) x.Text.Contains("こどもの日") AndAlso x.Left >= m5.Left AndAlso x.ForeColor = Color.Red)
            Assert.Equal(0, N_MONTH(8).DAYS)
            Assert.DoesNotContain(Boxes(r), Function(x) x.Text = "8月")
            ' With August left out, September starts four month widths after April's left edge.
            Assert.Equal(m4.Left + m4.Width * 4, Box(r, "9月").Left, 3)
        End Using
    End Sub

    <Fact>
    Public Sub 道徳時系列_月ごとに道徳の内容項目を持つ単元_休日は赤()
        Using f = TestEnv.OpenForm()
            Dim r = Dialog(3).CreateReport()
            Box(r, "光村図書")
            ' In this format, a unit carries its moral content item in parentheses.
            Dim t = Box(r, "かぼちゃのつる（A(1)）")
            Assert.True(t.Left >= Box(r, "4月").Left)
            Assert.Contains(Boxes(r), Function(x) x.Text.Contains("はなをそだてよう（D(17)）"))
            ' A unit with no moral content item is not listed.
            Assert.DoesNotContain(Boxes(r), Function(x) x.Text.Contains("ひらがなをかこう"))
            Dim y = r.Pages(0).OfType(Of RichTextBox).First(Function(x) x.Text.Contains("昭和の日"))
            ' In the rich-text event block, holiday characters are red and other events black.
            Assert.Equal(Color.Red, y.CharColor(y.Text.IndexOf("昭和の日")))
            Assert.Equal(Color.Black, y.CharColor(y.Text.IndexOf("入学式")))
        End Using
    End Sub

    <Fact>
    Public Sub 道徳内容項目別_項目の行に各科目の単元()
        Using f = TestEnv.OpenForm()
            Dim r = Dialog(4).CreateReport()
            Dim a1 = Box(r, "A(1) 善悪の判断、自律、自由と責任")
            Assert.Equal("かぼちゃのつる", RightOf(r, a1).Text)
            Dim d17 = Box(r, "D(17) 生命の尊さ")
            Dim t = Box(r, "はなをそだてよう")
            ' The unit sits on the same row as item D(17), inside its subject's column.
            Assert.Equal(d17.Top, t.Top, 3)
            Assert.Equal(Box(r, "生活（しぜん）").Left, t.Left, 3)
            ' The cell right of the item lies in the moral-education column.
            Assert.Equal(Box(r, "道徳").Left, RightOf(r, d17).Left, 3)
        End Using
    End Sub

    <Fact>
    Public Sub パネル形式_選んだ項目の単元に欄の番号の色と凡例()
        Using f = TestEnv.OpenForm()
            '色1は空欄、色2に項目
            Dim r = Dialog(0, Sub(i)
                                  ' Sets colouring kind 1 with the item in the second slot,
                                  ' leaving the first slot empty.
                                  i.色付け種類 = 1
                                  i.色付け2 = 1
                              End Sub).CreateReport()
            Assert.Equal(5 + 2.3F + 0.45F, Box(r, "A(1) 善悪の判断、自律、自由と責任").Left, 3)
            ' The plan image is the first picture wider than 100 pixels.
            Dim strip = CType(r.Pages(0).OfType(Of Picture).First(Function(p) p.Image.Width > 100).Image, Bitmap)
            Dim at = Function(nm As String)
                         Dim b = N_KAMOKU.SelectMany(Function(k) k.TANGEN).First(Function(x) x.TangenNm = nm).Box
                         ' Samples 3 pixels inside the unit's top-left corner. The subject column
                         ' and month header are added because the image includes them.
                         Return strip.GetPixel(NenkanSidoConst.C_科目幅 + b.X + 3, NenkanSidoConst.C_月高さ + b.Y + 3)
                     End Function
            ' A linked unit must take the colour of the second-slot swatch that PrintColorImage
            ' draws.
            Assert.Equal(NenkanSidoUtility.PrintColorImage(1, 1, True, False, True, False, False).GetPixel(0, 0).ToArgb(), at("かぼちゃのつる").ToArgb())
            Assert.Equal(Color.White.ToArgb(), at("はしのうえのおおかみ").ToArgb())
            Assert.Equal(Color.White.ToArgb(), at("ひらがなをかこう").ToArgb())
            '×状で３色なら右は白
            Assert.Equal(Color.White.ToArgb(), NenkanSidoUtility.PrintColorImage(40, 20, True, New List(Of Color) From {Color.Red, Color.Blue, Color.Green}).GetPixel(35, 10).ToArgb())
        End Using
    End Sub

    ' 保存先を選ばない(キャンセル)
    Private Class 取消Print
        Inherits F_Print
        ''' <summary>
        ''' Returning an empty name acts like cancelling the save dialog.
        ''' </summary>
        Protected Overrides Function SaveFileName(strName As String) As String
            Return ""
        End Function
    End Class

    Private Shared Function Export(kind As Integer) As IXLWorksheet
        ' A fresh GUID name keeps each export in its own temporary file.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Dim dlg = Dialog(kind)
        dlg.P_PRINT = False
        dlg.Export(path)
        ' Reads the saved workbook back and returns its first sheet.
        Return New XLWorkbook(path).Worksheet(1)
    End Function

    Private Shared Function Cell(ws As IXLWorksheet, s As String) As IXLCell
        ' First throws if no used cell has the text, so Cell also asserts presence.
        Return ws.CellsUsed().First(Function(c) c.GetString() = s)
    End Function

    <Fact>
    Public Sub Excel_月別単元配当表_見出しと月ごとの単元と合計()
        Using f = TestEnv.OpenForm()
            Dim ws = Export(1)
            Dim k = Cell(ws, "国語")
            ' Subject headings are on row 2, column labels on row 3, and month data starts on row
            ' 4.
            Assert.Equal(2, k.Address.RowNumber)
            Assert.Equal("単元", ws.Cell(3, k.Address.ColumnNumber + 1).GetString())
            Assert.Equal("4月", ws.Cell(4, 1).GetString())
            Assert.Equal("ひらがなをかこう", ws.Cell(4, k.Address.ColumnNumber + 1).GetString())
            Assert.Equal("20", ws.Cell(4, k.Address.ColumnNumber + 2).GetString())
            ' GetDataCount(4) is the number of rows April uses. Its last row is the total, so May
            ' starts at row 4 + n.
            Dim n = N_KAMOKU.GetDataCount(4)
            Assert.Equal("合計", ws.Cell(4 + n - 1, k.Address.ColumnNumber + 1).GetString())
            Assert.Equal("5月", ws.Cell(4 + n, 1).GetString())
            Dim tot = Cell(ws, "時数")
            ' The hours column in April's first row shows TangenTotalJisuu for April as an
            ' integer.
            Assert.Equal(CInt(N_KAMOKU.TangenTotalJisuu(clsGlobal.C_CL, 4)(0)).ToString(), ws.Cell(4, tot.Address.ColumnNumber).GetString())
            '保存をキャンセルすると画面は閉じず、印刷情報(パネル形式)も変わらない
            Dim info As New TC_年間指導計画印刷情報 With {.Nen = 1, .印刷形式 = 0}
            Using dlg As New 取消Print With {.P_SY = ComDB.DBGlobal.G_SY, .P_TCN = clsGlobal.C_TCN, .P_CL = clsGlobal.C_CL, .P_印刷情報 = info, .P_XLSX = New ExcelUtility, .P_PRINT = False}
                dlg.Show()
                dlg.btnOK.PerformClick()
                ' After a cancelled save, DialogResult stays None and the info keeps format 0.
                Assert.Equal(DialogResult.None, dlg.DialogResult)
                Assert.Equal(0, info.印刷形式)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Excel_道徳内容項目別_項目の行に各科目の単元()
        Using f = TestEnv.OpenForm()
            Dim ws = Export(4)
            Assert.Equal("内容項目", ws.Cell(2, 1).GetString())
            Assert.Equal("道徳", ws.Cell(2, 2).GetString())
            Dim a1 = Cell(ws, "A(1) 善悪の判断、自律、自由と責任")
            Assert.Equal("かぼちゃのつる", ws.Cell(a1.Address.RowNumber, 2).GetString())
            Dim c = Cell(ws, "生活（しぜん）").Address.ColumnNumber
            Assert.Equal("はなをそだてよう", ws.Cell(Cell(ws, "D(17) 生命の尊さ").Address.RowNumber, c).GetString())
            ' Several units in one cell are joined with LF, in plan order.
            Assert.Equal("はしのうえのおおかみ" & vbLf & "二わのことり", ws.Cell(Cell(ws, "B(6) 親切、思いやり").Address.RowNumber, 2).GetString())
        End Using
    End Sub

End Class
