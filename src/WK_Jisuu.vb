' Plain data holder for one entry: term, month, X and width, the linked unit, and the position and
' width for overflow output; everything starts at zero, Nothing or False except JisuuUmu, which
' starts True.
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class WK_JISUU
    '学期
    Public Property GAKI As Integer = 0
    '月
    Public Property MONTH As Integer = 0
    'X
    Public Property X As Integer = 0
    '幅
    Public Property Width As Integer = 0
    '時数の有無
    Public Property JisuuUmu As Boolean = True
    '単元
    Public Property TAN As WK_TANGEN = Nothing
    'あふれ有無
    Public Property OverFlow As Boolean = False
    'オーバーフロー出力位置
    Public Property OutputPos As Integer = 0
    'オーバーフロー出力幅
    Public Property OutputWidth As Integer = 0
End Class
