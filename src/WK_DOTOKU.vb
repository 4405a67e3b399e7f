' Holds an item's ID, NERAI and NAME, plus print layout values, and writes the item as one Excel
' row. Column 1 gets NERAI and NAME joined by a space, and each subject column gets that subject's
' text for this ID.
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class WK_DOTOKU
    'ID
    Public Property ID As Integer
    'ねらい
    Public Property NERAI As String
    '名前
    Public Property NAME As String
    '印刷時の高さ
    Public Property PrintH As Single = 0.0
    '印刷時のY座標
    Public Property PrintY As Single = 0.0
    '印刷時に使用するフォント
    Public Property PrintFont As Dictionary(Of Integer, Drawing.Font)
    '印刷時の高さ
    Public Property PrintHeight As Dictionary(Of Integer, Single)
    '印刷時に使用するテキストボックスコントロール
    Public Property PrintTbx As Dictionary(Of Integer, TextBox)
#Region "Excelファイル出力"
    ''' <summary>
    ''' Excelファイル出力
    ''' </summary>
    ''' <param name="xls"></param>
    ''' <param name="lstKamoku"></param>
    ''' <param name="sngWidth"></param>
    ''' <param name="intRow"></param>
    ''' <remarks></remarks>
    Public Sub OutputExcel(xls As ExcelUtility, lstKamoku As LIST_KAMOKU, sngWidth As Single, intRow As Integer)

        'ねらい並び名前
        xls.SetValue(intRow, 1, False, False, Me.NERAI & " " & Me.NAME)
        ' Column 1 is centred both ways, while the subject cells are top-aligned.
        xls.HorizontalAlignment(intRow, 1) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
        xls.VerticalAlignment(intRow, 1) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center
        xls.BackColor(intRow, 1) = NenkanSidoGlobals.P_月など背景色

        For Each kmk As WK_KAMOKU In lstKamoku
            ' Entries with SeqNo 0 get no cell, which leaves their column empty in this row.
            If kmk.SeqNo = 0 Then
                'ダミーは出力しない
            Else
                ' Each subject writes into its own column C1, with the text TangenText returns for
                ' this item's ID, so the row holds one cell per remaining subject.
                xls.SetValue(intRow, kmk.C1, False, False, kmk.TangenText(Me.ID))
                xls.HorizontalAlignment(intRow, kmk.C1) = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center
                xls.VerticalAlignment(intRow, kmk.C1) = AdvanceSoftware.ExcelCreator.VerticalAlignment.Top
                xls.FontSize(intRow, kmk.C1) = NenkanSidoConst.E_道徳内容項目別単元フォントサイズ
            End If
        Next

    End Sub
#End Region
End Class
