' Stand-in for the suite's spreadsheet wrapper ExcelUtility over AdvanceSoftware ExcelCreator (a commercial
' .xlsx writer): same calls, handed on to ClosedXML, which writes a real .xlsx. One sheet; rows and
' columns count from 1; column widths in Excel character units.
Imports ClosedXML.Excel

Namespace AdvanceSoftware.ExcelCreator
    Public Enum HorizontalAlignment
        Left
        Center
    End Enum

    Public Enum VerticalAlignment
        Top
        Center
    End Enum

    Public Enum BorderStyle
        None
        THIN
    End Enum
End Namespace

Public Class ExcelUtility
    Private _Book As New XLWorkbook
    Private ReadOnly Sheet As IXLWorksheet = _Book.Worksheets.Add("Sheet1")

    ''' <summary>値を書く（数字は数値、他は文字のまま。blnBold 太字、blnShrink 縮小して全体を表示；改行を含めば折り返す）</summary>
    Public Sub SetValue(r As Integer, c As Integer, blnBold As Boolean, blnShrink As Boolean, value As String)
        Dim d As Decimal
        With Sheet.Cell(r, c)
            If Decimal.TryParse(value, d) Then .SetValue(d) Else .SetValue(Of String)(value)
            .Style.Font.Bold = blnBold
            .Style.Alignment.ShrinkToFit = blnShrink
            .Style.Alignment.WrapText = value IsNot Nothing AndAlso value.Contains(vbLf)
        End With
    End Sub

    Public WriteOnly Property HorizontalAlignment(r As Integer, c As Integer) As AdvanceSoftware.ExcelCreator.HorizontalAlignment
        Set(v As AdvanceSoftware.ExcelCreator.HorizontalAlignment)
            Sheet.Cell(r, c).Style.Alignment.Horizontal = If(v = AdvanceSoftware.ExcelCreator.HorizontalAlignment.Center, XLAlignmentHorizontalValues.Center, XLAlignmentHorizontalValues.Left)
        End Set
    End Property

    Public WriteOnly Property VerticalAlignment(r As Integer, c As Integer) As AdvanceSoftware.ExcelCreator.VerticalAlignment
        Set(v As AdvanceSoftware.ExcelCreator.VerticalAlignment)
            Sheet.Cell(r, c).Style.Alignment.Vertical = If(v = AdvanceSoftware.ExcelCreator.VerticalAlignment.Center, XLAlignmentVerticalValues.Center, XLAlignmentVerticalValues.Top)
        End Set
    End Property

    Public WriteOnly Property BackColor(r As Integer, c As Integer) As Color
        Set(v As Color)
            Sheet.Cell(r, c).Style.Fill.BackgroundColor = XLColor.FromColor(v)
        End Set
    End Property

    Public WriteOnly Property FontSize(r As Integer, c As Integer) As Single
        Set(v As Single)
            Sheet.Cell(r, c).Style.Font.FontSize = v
        End Set
    End Property

    Public WriteOnly Property ColWidth(c As Integer) As Single
        Set(v As Single)
            Sheet.Column(c).Width = v
        End Set
    End Property

    Public Sub CellMerge(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
        Sheet.Range(r1, c1, r2, c2).Merge()
    End Sub

    ''' <summary>範囲の外枠</summary>
    Public Sub Box(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, b As AdvanceSoftware.ExcelCreator.BorderStyle)
        Sheet.Range(r1, c1, r2, c2).Style.Border.OutsideBorder = Border(b)
    End Sub

    Public Sub Box(r As Integer, c As Integer, b As AdvanceSoftware.ExcelCreator.BorderStyle)
        Box(r, c, r, c, b)
    End Sub

    ''' <summary>範囲の上辺</summary>
    Public Sub Over(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, b As AdvanceSoftware.ExcelCreator.BorderStyle)
        Sheet.Range(r1, c1, r2, c2).Style.Border.TopBorder = Border(b)
    End Sub

    ''' <summary>範囲の下辺</summary>
    Public Sub Under(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, b As AdvanceSoftware.ExcelCreator.BorderStyle)
        Sheet.Range(r1, c1, r2, c2).Style.Border.BottomBorder = Border(b)
    End Sub

    Public Sub SaveAs(path As String)
        _Book.SaveAs(path)
    End Sub

    Private Shared Function Border(b As AdvanceSoftware.ExcelCreator.BorderStyle) As XLBorderStyleValues
        Return If(b = AdvanceSoftware.ExcelCreator.BorderStyle.THIN, XLBorderStyleValues.Thin, XLBorderStyleValues.None)
    End Function
End Class
