''' <summary>
''' Holds shared defaults as Shared fields read through the class name: integer sizes, colours, inch
''' measurements worked out from millimetre and centimetre figures, and font names and sizes. Apart
''' from the two Const members at the end, all can be reassigned at run time, and every later reader
''' sees the change. Some fields are built from earlier ones, which works because Shared
''' initializers run in declaration order.
''' </summary>
Public Class NenkanSidoConst

    Public Shared C_科目幅 As Integer = 28
    Public Shared C_科目高さ As Integer = 150
    Public Shared C_行事予定高さ As Integer = 100
    Public Shared C_月高さ As Integer = 24
    Public Shared C_日数しきい値 As Integer = 3
    Public Shared C_１日の幅 As Integer = 22
    Public Shared C_あふれ時数幅 As Integer = 20
    Public Shared C_マークサイズ As Integer = 18
    Public Shared C_時数高さ As Integer = 20
    Public Shared C_道徳高さ As Integer = 20
    Public Shared C_月背景 As Color = Color.FromArgb(230, 225, 205)
    Public Shared C_科目背景 As Color = Color.FromArgb(255, 250, 235)
    Public Shared C_行事予定背景 As Color = Color.FromArgb(245, 240, 220)
    Public Shared C_パネル背景行事 As Color = Color.FromArgb(250, 250, 250)
    Public Shared C_パネル背景単元 As Color = Color.FromArgb(255, 255, 255)
    Public Shared C_時数背景 As Color = Color.FromArgb(255, 244, 244)
    Public Shared C_パネル陰影 As Boolean = False
    Public Shared C_選択時のパネル背景 As Color = Color.FromArgb(255, 255, 204)
    Public Shared C_選択時のパネル枠 As Color = Color.DarkOrange
    Public Shared C_線色 As Color = Color.FromArgb(180, 155, 125)
    ''' <summary>
    ''' With no As clause the field is typed Object and holds a boxed Color: C_選択時のパネル背景 with its
    ''' alpha set to 150, so it is partly transparent.
    ''' </summary>
    Public Shared C_ドラッグ時の影 = Color.FromArgb(150, C_選択時のパネル背景)
    Public Shared C_色設定 As Color = Color.FromArgb(80, 255, 145, 140)

    Public Shared C_行事予定スクロール As Color = Color.DarkBlue
    Public Shared C_移動ボタン As Color = Color.DarkOrange
    ''' <summary>
    ''' Color is a structure, so this copies the value of C_選択時のパネル枠 once at initialization;
    ''' reassigning that field later leaves this one unchanged.
    ''' </summary>
    Public Shared C_移動先マーク As Color = C_選択時のパネル枠
    Public Shared C_単元追加ボタン As Color = Color.PowderBlue
    Public Shared C_授業日数ゼロ月 As Boolean = False

    'Printing-----------------------------------------------------
    Public Shared P_左余白 As Integer = 5
    Public Shared P_右余白 As Integer = 5
    Public Shared P_上余白 As Integer = 5
    Public Shared P_下余白 As Integer = 5
    ''' <summary>
    ''' Millimetres to inches: (419 - 5 - 5) / 25.4 = 409 / 25.4 ≈ 16.10, evaluated once, so later
    ''' changes to the margins do not update it.
    ''' </summary>
    Public Shared P_印刷可能幅 As Single = (419 - NenkanSidoConst.P_左余白 - NenkanSidoConst.P_右余白) / 25.4
    Public Shared P_線の半分 As Single = 0.004
    Public Shared P_２重線間隔 As Single = 0.03 / 2.54

    Public Shared P_道徳幅割合 As Single = 0.25
    Public Shared P_時数幅割合 As Single = 0.15
    ''' <summary>
    ''' Centimetre figures divided by 2.54 give inches, e.g. 0.9 / 2.54 ≈ 0.354 for the minimum and
    ''' 1.0 / 2.54 ≈ 0.394 for the maximum.
    ''' </summary>
    Public Shared P_道徳幅最小 As Single = 0.9 / 2.54
    Public Shared P_道徳幅最大 As Single = 1.0 / 2.54
    Public Shared P_時数幅最大 As Single = 0.5 / 2.54
    Public Shared P_月別単元配当表合計高さ As Single = 0.7 / 2.54
    Public Shared P_月別単元配当表合計幅 As Single = 1.5 / 2.54
    Public Shared P_道徳背景 As Color = Color.FromArgb(251, 228, 213)
    Public Shared P_時数背景 As Color = Color.FromArgb(192, 192, 192)

    Public Shared E_１日の幅 As Integer = 5
    Public Shared E_パネルフォント名 As String = "ＭＳ ゴシック"
    Public Shared E_パネルタイトルフォントサイズ As Single = 11
    Public Shared E_パネルデータフォントサイズ As Single = 8

    Public Shared E_月横フォント名 As String = "ＭＳ ゴシック"
    Public Shared E_月横タイトルフォントサイズ As Single = 11
    Public Shared E_月横データフォントサイズ As Single = 8

    Public Shared E_月縦フォント名 As String = "ＭＳ ゴシック"
    Public Shared E_月縦タイトルフォントサイズ As Single = 11
    Public Shared E_月縦データフォントサイズ As Single = 8

    Public Shared E_道徳時系列フォント名 As String = "ＭＳ ゴシック"
    Public Shared E_道徳時系列タイトルフォントサイズ As Single = 8
    Public Shared E_道徳時系列通常フォントサイズ As Single = 8
    Public Shared E_道徳時系列単元フォントサイズ As Single = 6

    Public Shared E_道徳内容項目別フォント名 As String = "ＭＳ ゴシック"
    Public Shared E_道徳内容項目別タイトルフォントサイズ As Single = 8
    Public Shared E_道徳内容項目別通常フォントサイズ As Single = 8
    Public Shared E_道徳内容項目別単元フォントサイズ As Single = 6

    ''' <summary>
    ''' Unlike the fields above, these are Const, so they cannot change at run time and their values
    ''' are built into callers at compile time.
    ''' </summary>
    Public Const P_パネル最小フォントサイズ As Single = 5
    Public Const P_最小フォントサイズ As Single = 6

End Class
