Imports ComClass
Imports ComSys
Imports ComTeacher
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports PRJ_NenkanSido.NenkanSidoCombo

''' <summary>
''' 印刷(P_PRINT True)・Excel出力(P_PRINT False、P_XLSX)のダイアログ。設定は P_印刷情報 から読み、OK で書き戻す。
''' CreateReport と Export が画面を使わない本体。
''' </summary>
Public Class F_Print
    Inherits ComControl.ComHimaSubFormA

#Region "プロパティ"
    ''' <summary>
    ''' P_SY, P_TCN, P_CL and P_印刷情報 are read by CreateReport and Export. P_XLSX is used only when
    ''' exporting.
    ''' </summary>
    Public Property P_SY As SY
    Public Property P_TCN As TCN
    Public Property P_CL As CL
    Public Property P_印刷情報 As TC_年間指導計画印刷情報
    Public Property P_XLSX As ExcelUtility
    ''' <summary>
    ''' True means print preview. False means Excel output, which also restricts the selectable
    ''' formats in OnLoad.
    ''' </summary>
    Public Property P_PRINT As Boolean = True
#End Region

    ''' <summary>
    ''' The index matches 印刷形式 (0–4), the Select Case in CreateReport and the radio buttons. The
    ''' name also appears in the title and the default file name.
    ''' </summary>
    Public Shared ReadOnly 形式名() As String = {"パネル形式", "月別単元配当表", "行事覧月横", "道徳時系列", "道徳内容項目別"}
    'タイトル行の高さ
    Private Const H0 As Single = 0.35F

    ''' <summary>
    ''' Array bounds give 5 format radios, 3 check boxes, 2 colour-kind radios and 4 colour slots.
    ''' </summary>
    Private _rdbKind(4) As RadioButton
    Private _chk(2) As CheckBox
    Private _rdbColor(1) As RadioButton
    Private _cmbColor(3) As ComboBox
    Private _cmbPattern As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 152), .Width = 130}

#Region "画面"
    Public Sub New()
        ClientSize = New Size(520, 330)
        Dim grp1 As New GroupBox With {.Text = "印刷形式", .Location = New Point(12, 8), .Size = New Size(200, 160)}
        For i As Integer = 0 To 4
            _rdbKind(i) = New RadioButton With {.Text = 形式名(i), .Location = New Point(14, 22 + i * 26), .AutoSize = True}
            grp1.Controls.Add(_rdbKind(i))
        Next
        Dim CAP() As String = {"道徳内容項目(◆)を印刷", "印刷日を印刷", "合計を出力"}
        For i As Integer = 0 To 2
            _chk(i) = New CheckBox With {.Text = CAP(i), .Location = New Point(26, 178 + i * 24), .AutoSize = True}
            Controls.Add(_chk(i))
        Next
        Dim grp2 As New GroupBox With {.Text = "色付け", .Location = New Point(222, 8), .Size = New Size(286, 190)}
        _rdbColor(0) = New RadioButton With {.Text = "カテゴリー", .Location = New Point(14, 20), .AutoSize = True}
        _rdbColor(1) = New RadioButton With {.Text = "道徳", .Location = New Point(130, 20), .AutoSize = True}
        grp2.Controls.AddRange(_rdbColor)
        For i As Integer = 0 To 3
            ' Each label's background P_ColorTable(i) shows which colour slot i paints.
            grp2.Controls.Add(New Label With {.Text = "色" & (i + 1), .Location = New Point(14, 53 + i * 24), .AutoSize = True, .BackColor = P_ColorTable(i)})
            _cmbColor(i) = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(60, 50 + i * 24), .Width = 210}
            grp2.Controls.Add(_cmbColor(i))
        Next
        grp2.Controls.Add(New Label With {.Text = "パターン", .Location = New Point(14, 155), .AutoSize = True})
        _cmbPattern.Items.AddRange(New Object() {"×状", "横に分割"})
        grp2.Controls.Add(_cmbPattern)
        Controls.AddRange(New Control() {grp1, grp2})
        ' Both colour radios sit in grp2, so switching either one changes _rdbColor(0).Checked.
        ' This single handler is enough to reload the combos.
        AddHandler _rdbColor(0).CheckedChanged, Sub() SetColorItems()
        AddHandler btnOK.Click, AddressOf btnOK_Click
        ' OK は処理のあとで閉じる
        btnOK.DialogResult = DialogResult.None
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        With P_印刷情報
            TitleString = If(P_PRINT, "印刷", "Excel出力")
            ' 印刷形式 is used directly as an index, so stored values must be 0–4.
            _rdbKind(.印刷形式).Checked = True
            If Not P_PRINT Then
                '出力できるのは月別単元配当表と道徳内容項目別
                For Each i As Integer In {0, 2, 3}
                    _rdbKind(i).Enabled = False
                Next
                If .印刷形式 <> 4 Then _rdbKind(1).Checked = True
                ' Parent is grp2, so the whole colour group is disabled for Excel output.
                _rdbColor(0).Parent.Enabled = False
            End If
            _chk(0).Checked = .道徳印刷
            _chk(1).Checked = .印刷日
            _chk(2).Checked = .合計出力
            ' Checking _rdbColor(1) on a fresh form does not change _rdbColor(0), so its handler
            ' may not fire. SetColorItems is therefore called explicitly.
            _rdbColor(.色付け種類).Checked = True
            SetColorItems()
            Dim ID() As Integer = {.色付け1, .色付け2, .色付け3, .色付け4}
            ' Saved IDs are matched against the same kind of list the combos now hold. For
            ' example, saved ID 7 against list IDs [3, 7, 9] gives j = 1 and SelectedIndex 2. An
            ' ID that is not found leaves the blank item (index 0).
            Dim LST As List(Of NenkanSidoComboItem) = ColorItems(.色付け種類 = 0)
            For i As Integer = 0 To 3
                '一致する項目を選ぶ(先頭の空白の分 +1、無ければ空白)
                Dim intIndex As Integer = 0
                For j As Integer = 0 To LST.Count - 1
                    If LST(j).ID = ID(i) Then
                        intIndex = j + 1
                        Exit For
                    End If
                Next
                _cmbColor(i).SelectedIndex = intIndex
            Next
            _cmbPattern.SelectedIndex = .色付けパターン
        End With
    End Sub

    '色付け項目の候補(先頭は空白 = なし)
    Private Sub SetColorItems()
        ' Every combo is rebuilt with the blank item first and reset to it. Switching the colour
        ' kind therefore drops earlier selections.
        For Each cmb As ComboBox In _cmbColor
            cmb.Items.Clear()
            cmb.Items.Add(New NenkanSidoComboItem)
            cmb.Items.AddRange(ColorItems(_rdbColor(0).Checked).ToArray())
            cmb.SelectedIndex = 0
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        '選んだ印刷形式
        Dim intKind As Integer = 0
        ' The radios share grp1, so at most one is checked. If none is, format 0 is used.
        For i As Integer = 0 To 4
            If _rdbKind(i).Checked Then intKind = i
        Next
        Dim strPath As String = ""
        If Not P_PRINT Then
            '保存先を選ばなければ、設定を変えずに画面に残る
            strPath = SaveFileName(N_NEN & "年_" & 形式名(intKind) & ".xlsx")
            ' Returning here before the With block leaves P_印刷情報 unchanged and the dialog open.
            If strPath = "" Then Exit Sub
        End If
        With P_印刷情報
            .印刷形式 = intKind
            .道徳印刷 = _chk(0).Checked
            .印刷日 = _chk(1).Checked
            .合計出力 = _chk(2).Checked
            .色付け種類 = If(_rdbColor(0).Checked, 0, 1)
            .色付けパターン = _cmbPattern.SelectedIndex
            ' Each combo always holds at least the blank item and is set to an index in OnLoad or
            ' SetColorItems, so SelectedItem is a NenkanSidoComboItem.
            .色付け1 = CType(_cmbColor(0).SelectedItem, NenkanSidoComboItem).ID
            .色付け2 = CType(_cmbColor(1).SelectedItem, NenkanSidoComboItem).ID
            .色付け3 = CType(_cmbColor(2).SelectedItem, NenkanSidoComboItem).ID
            .色付け4 = CType(_cmbColor(3).SelectedItem, NenkanSidoComboItem).ID
        End With
        If P_PRINT Then
            ' Settings are written before the report is built, because CreateReport and Export
            ' read only P_印刷情報 and the globals, not the controls.
            CreateReport().ShowPreview(Me)
        Else
            Export(strPath)
        End If
        DialogResult = DialogResult.OK
    End Sub

    '保存するファイル(キャンセルなら空。テストでは上書きして答える)
    Protected Overridable Function SaveFileName(strName As String) As String
        ' Using disposes the dialog on both the OK and the cancel path.
        Using dlg As New SaveFileDialog With {.Filter = "Excel ファイル|*.xlsx", .FileName = strName}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return ""
            Return dlg.FileName
        End Using
    End Function
#End Region

#Region "共通"
    '印刷情報を印刷用グローバルへ
    Private Sub SetGlobals()
        ' Copies the saved settings into the shared print globals. Both CreateReport and Export
        ' call this first, so they work from P_印刷情報 alone.
        With P_印刷情報
            P_道徳印刷 = .道徳印刷
            P_印刷日 = .印刷日
            P_合計出力 = .合計出力
            P_色付けパターン = .色付けパターン
            Dim LST As List(Of NenkanSidoComboItem) = ColorItems(.色付け種類 = 0)
            '色の番号は欄の番号なので、空欄も詰めずに空の項目(ID 0)で残す。後ろの空欄は除く
            P_色付け情報 = New List(Of NenkanSidoComboItem)
            Dim intCount As Integer = 0
            ' For example, selections (5, 0, 8, 0) with 5 and 8 found give [item5, blank, item8,
            ' blank]. intCount ends at 3, and RemoveRange trims the list to 3 entries. An ID that
            ' is not found in LST also stays blank. With no selection the list is empty, so later
            ' Count > 0 tests mean "some colour chosen".
            For Each id As Integer In New Integer() {.色付け1, .色付け2, .色付け3, .色付け4}
                Dim ITEM As New NenkanSidoComboItem
                For Each C As NenkanSidoComboItem In LST
                    If id <> 0 AndAlso C.ID = id Then ITEM = C
                Next
                P_色付け情報.Add(ITEM)
                If ITEM.ID <> 0 Then intCount = P_色付け情報.Count
            Next
            P_色付け情報.RemoveRange(intCount, P_色付け情報.Count - intCount)
        End With
        ' 0.4 cm per line expressed in inches (about 0.157).
        P_LineHeight = 0.4F / 2.54F
    End Sub

    '色付け項目：分類項目、または学年の道徳内容項目
    Private Function ColorItems(blnBunrui As Boolean) As List(Of NenkanSidoComboItem)
        ' The Bunrui flag on each item later tells PrintPanel whether to test a unit's Bunrii list
        ' or its Dotoku list.
        Dim LST As New List(Of NenkanSidoComboItem)
        If blnBunrui Then
            For Each b As TC_BUNRUI_KOMOKU In P_TCN.L_TC_BUNRUI_KOMOKU
                LST.Add(New NenkanSidoComboItem With {.ID = b.BunruiId, .Name = b.BunruiNm, .Bunrui = True})
            Next
            Return LST
        End If
        For Each d As TC_DOTOKU_NAIYO_KOMOKU In P_TCN.L_TC_DOTOKU_NAIYO_KOMOKU.FindListByNen(N_NEN)
            LST.Add(New NenkanSidoComboItem With {.ID = d.DotokuId, .Name = d.Nerai & " " & d.Name, .Bunrui = False})
        Next
        Return LST
    End Function

    Private Function TitleText() As String
        ' Used as the report title and as the text of the first Excel cell (row 1, column 1).
        Return N_NEN & "年　年間指導計画　" & 形式名(P_印刷情報.印刷形式)
    End Function

    '科目(道徳を先頭に)、blnYotei なら行事予定を最初に
    Private Shared Function 科目一覧(blnYotei As Boolean) As LIST_KAMOKU
        ' Each group keeps the order of N_KAMOKU. The SeqNo 0 entry is left out when blnYotei is
        ' False.
        Dim L As New LIST_KAMOKU
        '行事予定、道徳(SubjectCd 11)、他の科目の順(それぞれ元の順)
        Dim DOTOKU As New List(Of WK_KAMOKU)
        Dim OTHER As New List(Of WK_KAMOKU)
        For Each KMK As WK_KAMOKU In N_KAMOKU
            If KMK.SeqNo = 0 Then
                If blnYotei Then L.Add(KMK)
            ElseIf KMK.SubjectCd = 11 Then
                DOTOKU.Add(KMK)
            Else
                OTHER.Add(KMK)
            End If
        Next
        L.AddRange(DOTOKU)
        L.AddRange(OTHER)
        Return L
    End Function

    '学年の道徳内容項目(各科目の単元の文字の高さから行の高さ)
    Private Function 道徳一覧(lst As LIST_KAMOKU) As List(Of WK_DOTOKU)
        Dim R As New List(Of WK_DOTOKU)
        For Each d As TC_DOTOKU_NAIYO_KOMOKU In P_TCN.L_TC_DOTOKU_NAIYO_KOMOKU.FindListByNen(N_NEN)
            ' Every subject gets the same unit font here. The row height is the largest of the
            ' minimum subject height, the item label's wrapped height and each subject's unit text
            ' for this item.
            Dim D2 As New WK_DOTOKU With {.ID = d.DotokuId, .NERAI = d.Nerai, .NAME = d.Name, .PrintFont = New Dictionary(Of Integer, Font)}
            D2.PrintH = Math.Max(P_道徳内容項目別科目高さ, TextHeight(d.Nerai & " " & d.Name, P_道徳内容項目別フォント, P_道徳内容項目別項目幅))
            For Each kmk As WK_KAMOKU In lst
                D2.PrintFont(kmk.SeqNo) = P_道徳内容項目別単元フォント
                D2.PrintH = Math.Max(D2.PrintH, TextHeight(kmk.TangenText(d.DotokuId), P_道徳内容項目別単元フォント, P_道徳内容項目別科目幅))
            Next
            R.Add(D2)
        Next
        Return R
    End Function

    '幅 w(インチ)に折り返した文字の高さ(余白込み)
    Private Shared Function TextHeight(s As String, f As Font, w As Single) As Single
        ' A 1×1 bitmap supplies a Graphics for measuring and its DPI. The width in inches, less
        ' 0.12 padding, becomes a pixel wrap width, and the height in pixels is divided by DpiY
        ' back to inches. For example, w = 1.12 at 96 DPI wraps at 96 px.
        Using b As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(b)
            Return g.MeasureString(s, f, CInt((w - 0.12F) * g.DpiX)).Height / g.DpiY + 0.08F
        End Using
    End Function

    '中央揃えの見出しセル
    Private Shared Function Cell(l As SectionReportModel.ControlCollection, s As String, x As Single, y As Single, w As Single, h As Single) As TextBox
        ' ShrinkToFit lets long labels shrink to fit the fixed cell size instead of overflowing.
        Dim t As TextBox = ReportUnility.CreateTextBox(l, P_月別単元配当表フォント, x, y, w, h)
        t.Text = s
        t.Alignment = TextAlignment.Center
        t.VerticalAlignment = VerticalTextAlignment.Middle
        t.ShrinkToFit = True
        Return t
    End Function

    '見出し行(y～y+h)：枠と、背景色の付いたセル {文字, x, 幅}
    Private Shared Sub HeaderRow(l As SectionReportModel.ControlCollection, y As Single, h As Single, cells As List(Of Object()))
        ' Cells must be given left to right and the list must not be empty, because Last()
        ' supplies the right edge. Each cell draws its own left border, and the top, bottom and
        ' closing right lines span from 0 to that edge.
        For Each c As Object() In cells
            Cell(l, CStr(c(0)), CSng(c(1)), y, CSng(c(2)), h).BackColor = P_月など背景色
            ReportUnility.CreateLine(l, CSng(c(1)), y, CSng(c(1)), y + h, LineStyle.Solid)
        Next
        Dim X As Single = CSng(cells.Last()(1)) + CSng(cells.Last()(2))
        ReportUnility.CreateLine(l, X, y, X, y + h, LineStyle.Solid)
        ReportUnility.CreateLine(l, 0, y, X, y, LineStyle.Solid)
        ReportUnility.CreateLine(l, 0, y + h, X, y + h, LineStyle.Solid)
    End Sub

    Private Shared Function Fmt(v As Object) As String
        ' CDec of Nothing is 0, giving "0". Values print with at most two decimals, for example
        ' 12.50 as "12.5" and 3 as "3".
        Return CDec(v).ToString("0.##")
    End Function
#End Region

#Region "印刷"
    '***************************************************************************
    '機能：P_印刷情報 の印刷形式の帳票を作る(ページまで組む)
    '***************************************************************************
    Public Function CreateReport() As SectionReport
        ' Must run first, since every Print routine below reads the globals it sets.
        SetGlobals()
        Dim rpt As New SectionReport With {.Title = TitleText()}
        Dim t As TextBox = ReportUnility.CreateTextBox(rpt.PageHeader.Controls, New Font(P_月別単元配当表フォント.FontFamily, 12), 0, 0, P_印刷範囲幅, H0)
        t.Text = rpt.Title
        If P_印刷日 Then
            ' Drawn over the same full-width area as the title, but right-aligned, so the two
            ' texts share one line.
            t = ReportUnility.CreateTextBox(rpt.PageHeader.Controls, P_月別単元配当表フォント, 0, 0, P_印刷範囲幅, H0)
            t.Text = "印刷日 " & Today.ToString("yyyy/MM/dd")
            t.Alignment = TextAlignment.Right
        End If
        rpt.PageHeader.Height = H0
        '色付けの凡例(パネル形式・月別単元配当表・行事覧月横)
        For i As Integer = 0 To If(P_印刷情報.印刷形式 <= 2, P_色付け情報.Count, 0) - 1
            If P_色付け情報(i).ID = 0 Then Continue For
            Dim X As Single = 5 + i * 2.3F
            rpt.PageHeader.Controls.Add(New Picture With {.Image = PrintColorImage(40, 20, True, i = 0, i = 1, i = 2, i = 3), .Left = X, .Top = 0.05F, .Width = 0.4F, .Height = P_色凡例高さ})
            t = ReportUnility.CreateTextBox(rpt.PageHeader.Controls, P_色凡例フォント, X + 0.45F, 0.05F, 1.8F, P_色凡例高さ)
            t.Text = P_色付け情報(i).Name
            t.VerticalAlignment = VerticalTextAlignment.Middle
            t.ShrinkToFit = True
        Next
        Select Case P_印刷情報.印刷形式
            Case 0
                PrintPanel(rpt)
            Case 1
                Print月縦(rpt)
            Case 2
                Print月横(rpt)
            Case 3
                Print時系列(rpt)
            Case 4
                Print内容項目別(rpt)
        End Select
        Return rpt
    End Function

    'パネル形式：画面の画像(月見出し・科目・単元)を選んだ項目で色付けし、縮尺が最も大きくなる段数に
    '月の境で分けてページに合わせる
    Private Sub PrintPanel(rpt As SectionReport)
        Dim K As LIST_KAMOKU = N_KAMOKU
        ' W is the widest of the month header image and every subject's right edge. H stacks the
        ' month header height on the units image. Both are in pixels.
        Dim W As Integer = N_MONTH.P_IMAGE.Width
        For Each KMK As WK_KAMOKU In K
            W = Math.Max(W, KMK.RightPosition(True))
        Next
        Dim H As Integer = C_月高さ + K.P_IMAGE1.Height
        Dim img As New Bitmap(W, H)
        Using g As Graphics = Graphics.FromImage(img)
            g.Clear(Color.White)
            g.DrawImage(N_MONTH.P_IMAGE, 0, 0, N_MONTH.P_IMAGE.Width, C_月高さ)
            For Each KMK As WK_KAMOKU In K
                For Each T As WK_TANGEN In KMK.TANGEN
                    '色1～4の項目を持つか
                    Dim F(3) As Boolean
                    For i As Integer = 0 To 3
                        ' A slot counts only if it exists and the unit's category or moral list
                        ' holds its ID. Unused trailing slots were trimmed in SetGlobals, hence
                        ' the Count check.
                        F(i) = i < P_色付け情報.Count AndAlso If(P_色付け情報(i).Bunrui, T.Bunrii, T.Dotoku).Contains(P_色付け情報(i).ID)
                    Next
                    ' Units with no matching colour, or with a zero-width box, keep a white
                    ' background.
                    If F.Contains(True) AndAlso T.Box.Width > 0 Then
                        g.DrawImage(PrintColorImage(T.Box.Width, T.Box.Height, True, F(0), F(1), F(2), F(3)), T.Box.X, C_月高さ + T.Box.Y, T.Box.Width, T.Box.Height)
                    End If
                Next
            Next
            '単元の画像は白を透かして色の上に重ねる
            Dim ia As New Imaging.ImageAttributes
            ' Keying white to white makes the units image's white pixels transparent, so the
            ' colour fills drawn above show through.
            ia.SetColorKey(Color.White, Color.White)
            g.DrawImage(K.P_IMAGE2, New Rectangle(0, C_月高さ, W, K.P_IMAGE2.Height), 0, 0, W, K.P_IMAGE2.Height, GraphicsUnit.Pixel, ia)
        End Using

        Dim sec As New Section With {.Height = P_印刷範囲高さ - H0}
        Dim AH As Single = sec.Height - 0.1F
        '縮尺が最も大きくなる段数(1～4、同じなら少ない方)
        Dim N As Integer = 1
        Dim SC As Single = 0
        For d As Integer = 1 To 4
            ' The scale is in inches per pixel: the smaller of the width fit for one strip (plus
            ' the subject column) and the height fit for d strips with 0.1-inch gaps. For example,
            ' W = 2000, column 100, width 10, H = 300, AH = 7 gives about 0.0048, 0.0091, 0.0076
            ' and 0.0056 for d = 1 to 4, so N = 2.
            Dim S As Single = Math.Min(P_印刷範囲幅 / (W / d + C_科目幅), (AH - (d - 1) * 0.1F) / (H * d))
            ' The comparison is strict, so a tie keeps the smaller number of strips.
            If d = 1 OrElse S > SC Then
                N = d
                SC = S
            End If
        Next
        Dim X0 As Integer = 0
        For i As Integer = 1 To N
            '段の右端：最後の段は全体の右端、他は均等割りの位置に最も近い月の境(同じなら先の月)
            Dim X1 As Integer = W
            If i <> N Then
                Dim dblMin As Double = Double.MaxValue
                For Each M As WK_MONTH In N_MONTH.Values
                    ' Strips are cut only at month boundaries, so a month is never split across
                    ' strips. The cut may land off the even share W·i/N.
                    If Math.Abs(M.X + M.W - W * i / N) < dblMin Then
                        X1 = M.X + M.W
                        dblMin = Math.Abs(X1 - W * i / N)
                    End If
                Next
            End If
            ' Each strip repeats the subject-name column on its left, followed by the pixel slice
            ' X0..X1 of the full image.
            Dim strip As New Bitmap(C_科目幅 + X1 - X0, H)
            Using g As Graphics = Graphics.FromImage(strip)
                g.Clear(Color.White)
                g.DrawImage(K.P_IMAGE1, 0, C_月高さ, C_科目幅, K.P_IMAGE1.Height)
                g.DrawImage(img, New Rectangle(C_科目幅, 0, X1 - X0, H), New Rectangle(X0, 0, X1 - X0, H), GraphicsUnit.Pixel)
            End Using
            ' Strips stack downward with a 0.1-inch gap. Width and height use the single scale SC,
            ' so every strip has the same scale.
            sec.Controls.Add(New Picture With {.Image = strip, .Top = (i - 1) * (H * SC + 0.1F), .Width = strip.Width * SC, .Height = H * SC})
            X0 = X1
        Next
        rpt.PrintSection(sec)
    End Sub

    '月別単元配当表：列が科目、行が月
    Private Sub Print月縦(rpt As SectionReport)
        Dim K As LIST_KAMOKU = N_KAMOKU
        Dim MONTHS As List(Of Integer) = N_MONTH.PrintMonths()
        ' Positions must be set before K.Print draws the subject headers below the title at H0.
        K.SetPrintPosition(P_道徳印刷)
        K.Print(rpt.PageHeader.Controls, P_道徳印刷, H0)
        Cell(rpt.PageHeader.Controls, "月", 0, H0, P_月縦月幅, P_月縦科目高さ * 2).BackColor = P_月など背景色
        rpt.PageHeader.Height = H0 + P_月縦科目高さ * 2

        Dim sec As New Section
        ' One Section and its text boxes are refilled for each month before PrintSection is
        ' called. The Count > 0 flag tells the helper whether any colour slot is set.
        Dim DIC As New DIC_PR_月縦(sec.Controls, K, MONTHS, P_道徳印刷, P_色付け情報.Count > 0)
        Dim HD As TextBox = Cell(sec.Controls, "", 0, 0, P_月縦月幅, 0)
        Dim T1 As TextBox = Cell(sec.Controls, "", K.PrintX2, 0, P_月別単元配当表合計幅, 0)
        Dim T2 As TextBox = Cell(sec.Controls, "", K.PrintX3, 0, P_月別単元配当表合計幅, 0)
        For Each M As Integer In MONTHS
            ' Height is the month's line count times the line height. For example, 5 lines give
            ' about 0.79 inch.
            N_MONTH(M).PrintH = K.GetDataCount(M) * P_LineHeight
            HD.Height = N_MONTH(M).PrintH
            T1.Height = HD.Height
            T2.Height = HD.Height
            Dim TOT() As Object = K.TangenTotalJisuu(P_CL, M)
            T1.Text = Fmt(TOT(0))
            T2.Text = Fmt(TOT(1))
            ' The section takes the height returned by DIC.Print for this month.
            sec.Height = DIC.Print(M, K, HD)
            rpt.PrintSection(sec)
        Next
    End Sub

    '行事覧月横：行が科目(行事予定が先頭)、列が月
    Private Sub Print月横(rpt As SectionReport)
        Dim MONTHS As List(Of Integer) = N_MONTH.PrintMonths()
        ' Width left after the subject column and two total columns, shared among the months. For
        ' example, (10.5 − 1.5 − 2·0.5) / 12 ≈ 0.667 inch.
        Dim W As Single = (P_印刷範囲幅 - P_月横科目幅 - P_月別単元配当表合計幅 * 2) / MONTHS.Count
        ReportUnility.SetColWidth(W, P_道徳印刷)
        Dim HEAD As New List(Of Object()) From {New Object() {"", 0.0F, P_月横科目幅}}
        With N_MONTH
            .PrintX1 = P_月横科目幅
            Dim X As Single = .PrintX1
            For Each M As Integer In MONTHS
                .Item(M).PrintX = X
                .Item(M).PrintW = W
                HEAD.Add(New Object() {M & "月", X, W})
                X += W
            Next
            ' PrintX2, PrintX3 and PrintX4 are the left edges of 時数 and 標準時数 and the right edge of
            ' the table. The row boxes below are placed using them.
            .PrintX2 = X
            .PrintX3 = .PrintX2 + P_月別単元配当表合計幅
            .PrintX4 = .PrintX3 + P_月別単元配当表合計幅
            HEAD.Add(New Object() {"時数", .PrintX2, P_月別単元配当表合計幅})
            HEAD.Add(New Object() {"標準時数", .PrintX3, P_月別単元配当表合計幅})
        End With
        HeaderRow(rpt.PageHeader.Controls, H0, P_月横月高さ, HEAD)
        rpt.PageHeader.Height = H0 + P_月横月高さ

        Dim sec As New Section
        Dim DIC As New DIC_PR_月横(sec.Controls, N_KAMOKU, MONTHS, P_道徳印刷, P_色付け情報.Count > 0)
        Dim HD As TextBox = Cell(sec.Controls, "", 0, 0, P_月横科目幅, 0)
        Dim T1 As TextBox = Cell(sec.Controls, "", N_MONTH.PrintX2, 0, P_月別単元配当表合計幅, 0)
        Dim T2 As TextBox = Cell(sec.Controls, "", N_MONTH.PrintX3, 0, P_月別単元配当表合計幅, 0)
        For Each KMK As WK_KAMOKU In N_KAMOKU
            Dim N As Integer = KMK.GetMaxLines(MONTHS)
            ' 行数は月別単元配当表と同じ(合計出力なら最終行が合計)
            N = If(P_合計出力 AndAlso KMK.SeqNo <> 0, If(N <= 2, 3, N + 1), Math.Max(N, 3))
            KMK.PrintH = N * P_LineHeight
            HD.Height = KMK.PrintH
            T1.Height = HD.Height
            T2.Height = HD.Height
            Dim intJisuu As Integer = 0
            For Each M As Integer In MONTHS
                intJisuu += KMK.TangenJisuu(M)
            Next
            ' The SeqNo 0 row has no hours, so both total cells are blank.
            T1.Text = If(KMK.SeqNo = 0, "", Fmt(intJisuu))
            T2.Text = If(KMK.SeqNo = 0, "", Fmt(KMK.HyojunJisuu))
            sec.Height = DIC.Print(KMK, MONTHS, HD)
            rpt.PrintSection(sec)
        Next
    End Sub

    '道徳時系列：行が科目(行事予定、道徳、他の科目)、列が月。月ごとに道徳の内容項目を持つ単元
    Private Sub Print時系列(rpt As SectionReport)
        Dim K As LIST_KAMOKU = 科目一覧(True)
        Dim MONTHS As List(Of Integer) = N_MONTH.PrintMonths()
        Dim X0 As Single = P_道徳時系列科目幅 + P_道徳時系列準拠幅
        ' Months share the width left after the subject and 準拠 columns. N_MONTH.PrintX2 is set to
        ' the page width as the right edge.
        Dim W As Single = (P_印刷範囲幅 - X0) / MONTHS.Count
        Dim HEAD As New List(Of Object()) From {New Object() {"教科", 0.0F, P_道徳時系列科目幅}, New Object() {"準拠", P_道徳時系列科目幅, P_道徳時系列準拠幅}}
        For i As Integer = 0 To MONTHS.Count - 1
            N_MONTH(MONTHS(i)).PrintX = X0 + W * i
            N_MONTH(MONTHS(i)).PrintW = W
            HEAD.Add(New Object() {MONTHS(i) & "月", X0 + W * i, W})
        Next
        N_MONTH.PrintX2 = P_印刷範囲幅
        HeaderRow(rpt.PageHeader.Controls, H0, P_道徳時系列月高さ, HEAD)
        rpt.PageHeader.Height = H0 + P_道徳時系列月高さ

        Dim sec As New Section
        Dim DIC As New DIC_PR_時系列(sec.Controls, MONTHS)
        Dim NM As TextBox = Cell(sec.Controls, "", 0, 0, P_道徳時系列科目幅, 0)
        Dim SEI As TextBox = Cell(sec.Controls, "", P_道徳時系列科目幅, 0, P_道徳時系列準拠幅, 0)
        For i As Integer = 0 To K.Count - 1
            Dim KMK As WK_KAMOKU = K(i)
            '月ごとのフォントと行の高さ(最大科目高さを超えればフォントを小さく)
            KMK.PrintH = P_道徳時系列月高さ * 2
            For Each M As Integer In MONTHS
                Dim F As Font = If(KMK.SeqNo = 0, P_道徳時系列フォント, P_道徳時系列単元フォント)
                Dim S As String = If(KMK.SeqNo = 0, KMK.YOTEI(M).Yotei, KMK.TangenDotokuText(M))
                ' The font shrinks in 0.5 pt steps until the text fits P_最大科目高さ1 or the size
                ' reaches the minimum. Each month keeps its own font, and the row takes the
                ' tallest month's height.
                Do While TextHeight(S, F, W) > P_最大科目高さ1 AndAlso F.Size > P_最小フォントサイズ
                    F = New Font(F.FontFamily, F.Size - 0.5F)
                Loop
                KMK.PrintFont(M) = F
                KMK.PrintH = Math.Max(KMK.PrintH, TextHeight(S, F, W))
            Next
            ' An empty Junkyo or "99" hides the 準拠 cell, and the name box widens to X0 to cover
            ' both columns.
            Dim blnJunkyo As Boolean = Not (String.IsNullOrEmpty(KMK.Junkyo) OrElse KMK.Junkyo = "99")
            NM.Text = KMK.KamokuNm
            NM.Width = If(blnJunkyo, P_道徳時系列科目幅, X0)
            NM.Height = KMK.PrintH
            SEI.Text = KMK.SeiNm
            SEI.Visible = blnJunkyo
            SEI.Height = KMK.PrintH
            DIC.Unvisible()
            ' Unvisible runs before each Print because the same Section is reused. The second
            ' argument is True for the SeqNo 0 row and for the last row.
            sec.Height = DIC.Print(KMK, KMK.SeqNo = 0 OrElse i = K.Count - 1, 0)
            rpt.PrintSection(sec)
        Next
    End Sub

    '道徳内容項目別：行が学年の道徳内容項目、列が科目(道徳が先頭)。各欄はその項目の単元
    Private Sub Print内容項目別(rpt As SectionReport)
        Dim K As LIST_KAMOKU = 科目一覧(False)
        '道徳の科目の後ろには２重線の間隔を開ける
        Dim intDotoku As Integer = 0
        For Each KMK As WK_KAMOKU In K
            If KMK.SubjectCd = 11 Then intDotoku += 1
        Next
        ' One extra gap is reserved per moral subject. For example, (10 − 2 − 1·0.05) / 8 ≈ 0.994
        ' inch per subject.
        P_道徳内容項目別科目幅 = (P_印刷範囲幅 - P_道徳内容項目別項目幅 - intDotoku * P_２重線間隔) / K.Count
        K.SetPrintPosition()
        Dim HH As Single = P_道徳内容項目別科目高さ + P_道徳内容項目別準拠高さ * 2
        K.Print(rpt.PageHeader.Controls, P_CL, H0)
        Cell(rpt.PageHeader.Controls, "内容項目", 0, H0, K.PrintX1, HH).BackColor = P_月など背景色
        rpt.PageHeader.Height = H0 + HH

        Dim sec As New Section
        Dim DIC As New DIC_PR_内容項目別(sec.Controls, K)
        ' Draws the column lines through the header area from H0 to H0 + HH, matching the lines
        ' the rows draw.
        DIC.DrawLine(rpt.PageHeader.Controls, H0, H0 + HH)
        Dim LBL As TextBox = ReportUnility.CreateTextBox(sec.Controls, P_道徳内容項目別フォント, 0, 0, K.PrintX1, 0)
        LBL.Padding = ReportUnility.内容項目別余白
        ' Each item's row height PrintH comes from 道徳一覧, so the label and the subject cells share
        ' one height.
        For Each D As WK_DOTOKU In 道徳一覧(K)
            DIC.Unvisible()
            LBL.Text = D.NERAI & " " & D.NAME
            LBL.Height = D.PrintH
            sec.Height = DIC.Print(D, K)
            rpt.PrintSection(sec)
        Next
    End Sub
#End Region

#Region "Excel出力"
    '***************************************************************************
    '機能：P_印刷情報 の印刷形式(月別単元配当表・道徳内容項目別)を P_XLSX に書いて保存する
    '***************************************************************************
    Public Sub Export(strPath As String)
        SetGlobals()
        Dim xls As ExcelUtility = P_XLSX
        ' The print date, when wanted, is appended to the title in the same cell instead of being
        ' placed in a separate cell.
        xls.SetValue(1, 1, True, False, TitleText() & If(P_印刷日, "　印刷日 " & Today.ToString("yyyy/MM/dd"), ""))
        '列幅は文字数(1文字 約2mm)
        Dim EW As Single = E_横幅 / 2
        ' Any format other than 4 takes the month-table path.
        If P_印刷情報.印刷形式 = 4 Then
            Dim K As LIST_KAMOKU = 科目一覧(False)
            xls.ColWidth(1) = 24
            ' The first column is fixed at 24 characters. The rest of the width is shared equally
            ' among the subjects.
            E_ColWidth = (EW - 24) / K.Count
            K.OutputExcel(xls, P_CL, E_ColWidth, 2)
            HeaderCell(xls, "内容項目", 2, 1, 4)
            ' Subject headers fill rows 2–4, which the 内容項目 cell merges, so the items start at row
            ' 5.
            Dim R As Integer = 5
            For Each D As WK_DOTOKU In 道徳一覧(K)
                D.OutputExcel(xls, K, E_ColWidth, R)
                ' Every cell from column 1 through K.C2 in the row gets a thin border.
                For C As Integer = 1 To K.C2
                    xls.Box(R, C, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
                Next
                R += 1
            Next
        Else
            Dim K As LIST_KAMOKU = N_KAMOKU
            '行事予定以外の科目数
            Dim N As Integer = 0
            For Each KMK As WK_KAMOKU In K
                If KMK.SeqNo <> 0 Then N += 1
            Next
            E_DotokuWidth = If(P_道徳印刷, 5, 0.5F)
            E_JisuuWidth = 3
            E_ColWidth = 6
            ' Whatever remains after the month column, each non-schedule subject's moral and hours
            ' columns and the two total columns is shared by all subjects, the schedule row
            ' included. For example, EW = 150, N = 8 with moral on gives (150 − 4 − 64 − 12) / 9 ≈
            ' 7.78.
            E_TangenWidth = (EW - 4 - N * (E_DotokuWidth + E_JisuuWidth) - E_ColWidth * 2) / K.Count
            xls.ColWidth(1) = 4
            K.OutputExcel(xls, P_道徳印刷, E_DotokuWidth, E_TangenWidth, E_JisuuWidth, E_ColWidth, 2)
            HeaderCell(xls, "月", 2, 1, 3)
            Dim R As Integer = 4
            For Each M As Integer In N_MONTH.PrintMonths()
                Dim L As Integer = K.GetDataCount(M)
                Dim TOT() As Object = K.TangenTotalJisuu(P_CL, M)
                ' Each month's label and its two totals are merged down over that month's L data
                ' rows. R then advances by L.
                HeaderCell(xls, M & "月", R, 1, R + L - 1)
                HeaderCell(xls, Fmt(TOT(0)), R, K.C1, R + L - 1)
                HeaderCell(xls, Fmt(TOT(1)), R, K.C2, R + L - 1)
                R += L
            Next
        End If
        xls.SaveAs(strPath)
    End Sub

    '縦に結合した中央揃えの枠付きセル
    Private Shared Sub HeaderCell(xls As ExcelUtility, s As String, r1 As Integer, c As Integer, r2 As Integer)
        ' The text goes into the top cell. The range r1..r2 in column c is then merged, centred
        ' and given a thin box.
        xls.SetValue(r1, c, False, True, s)
        xls.CellMerge(r1, c, r2, c)
        xls.HorizontalAlignment(r1, c) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
        xls.VerticalAlignment(r1, c) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
        xls.Box(r1, c, r2, c, AdvanceSoftware.ExcelCreator.BorderStyle.THIN)
    End Sub
#End Region

End Class
