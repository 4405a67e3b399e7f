' Holds the program's shared run-time state as Shared fields reached through the class name:
' working values, list and dictionary references, shared fonts and check boxes, and print and
' export measurements. Several start as copies of NenkanSidoConst values taken when this class is
' first initialized, so later edits to those fields do not flow through to these. Reference fields
' with no initializer start as Nothing and must be assigned before use.
Imports PRJ_NenkanSido.NenkanSidoCombo
Imports ComControl
Public Class NenkanSidoGlobals
    Public Shared N_NEN As Integer = 1
    Public Shared N_科目高さ As Integer = NenkanSidoConst.C_科目高さ
    Public Shared N_行事予定高さ As Integer = NenkanSidoConst.C_行事予定高さ
    Public Shared N_DAYW As Integer = NenkanSidoConst.C_１日の幅
    ''' <summary>
    ''' Each Font here is a single instance created at type initialization and shared by every
    ''' reader of the field.
    ''' </summary>
    Public Shared N_KAMOKUF As Font = New Font("ＭＳ ゴシック", 11)
    Public Shared N_JISUUF As Font = New Font("ＭＳ ゴシック", 9.75)
    Public Shared N_OVERFLOW As Integer = NenkanSidoConst.C_あふれ時数幅
    Public Shared N_１文字幅 As Single = 0
    Public Shared N_SCALE As Integer = 3
    Public Shared N_KAMOKU As LIST_KAMOKU
    Public Shared N_MONTH As DIC_MONTH
    Public Shared N_YOTEI As List(Of WK_YOTEI)
    ''' <summary>
    ''' Rectangle is a structure, so these start as an empty all-zero rectangle rather than Nothing.
    ''' </summary>
    Public Shared N_MINUS As Rectangle
    Public Shared N_PLUS As Rectangle
    Public Shared N_UPDOWN As List(Of WK_SCROLL)
    ''' <summary>
    ''' The Imports of NenkanSidoCombo lets this type be named without qualification; P_色付け情報 below
    ''' spells out the same type in full.
    ''' </summary>
    Public Shared N_Color As NenkanSidoComboItem
    Public Shared P_C1 As ComCheckBox
    Public Shared P_C2 As ComCheckBox

    '--- Printing
    Public Shared P_印刷範囲幅 As Single = (420 - NenkanSidoConst.P_左余白 - NenkanSidoConst.P_右余白) / 25.4
    ''' <summary>
    ''' (295 - 5 - 5) / 25.4 = 285 / 25.4 ≈ 11.22 inches.
    ''' </summary>
    Public Shared P_印刷範囲高さ As Single = (295 - NenkanSidoConst.P_上余白 - NenkanSidoConst.P_下余白) / 25.4
    Public Shared P_KamokuIndex As List(Of Integer()) = Nothing
    ''' <summary>
    ''' There are four colours, each with alpha 120 so fills drawn with them stay partly
    ''' transparent; an index above 3 throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared P_ColorTable() As Color = New Color() {Color.FromArgb(120, 224, 102, 102),
                                                              Color.FromArgb(120, 109, 158, 235),
                                                              Color.FromArgb(120, 147, 196, 125),
                                                              Color.FromArgb(120, 255, 217, 102)}
    Public Shared P_色凡例高さ As Single = 0.5 / 2.54
    Public Shared P_色凡例フォント As Font = New Font("ＭＳ ゴシック", 8)
    Public Shared P_色付け情報 As List(Of NenkanSidoCombo.NenkanSidoComboItem)
    Public Shared P_色付けパターン As Integer = 0
    Public Shared P_道徳印刷 As Boolean = False
    Public Shared P_印刷日 As Boolean = False

    Public Shared P_月など背景色 As Color = Color.FromArgb(240, 240, 240)
    Public Shared P_パネル月高さ As Single = 0.5 / 2.54
    Public Shared P_パネル科目高さ As Single = 0
    Public Shared P_パネル科目幅mm As Integer = 5
    ''' <summary>
    ''' 5 / 25.4 ≈ 0.197 inches, computed once from P_パネル科目幅mm, so changing the millimetre field
    ''' later does not update this one.
    ''' </summary>
    Public Shared P_パネル科目幅 As Single = P_パネル科目幅mm / 25.4
    Public Shared P_パネル形式フォント As Font = New Font("ＭＳ ゴシック", 8)
    Public Shared P_時数フォント1 As Font = New Font("ＭＳ ゴシック", 7)
    Public Shared P_最大科目高さ1 As Single = 6.0 / 2.54
    Public Shared P_時数高さ As Single = 0.3 / 2.54
    Public Shared P_テキストボックス余白 As Single = 0.05 / 2.54

    ' 月別単元配当表------------------------------------------
    Public Shared P_月別単元配当表フォント As Font = New Font("ＭＳ ゴシック", 8)
    Public Shared P_道徳内容項目フォント As Font = New Font("ＭＳ ゴシック", 7)
    Public Shared P_月別単元配当表時数フォント As Font = New Font("ＭＳ ゴシック", 7)
    Public Shared P_合計出力 As Boolean = True
    Public Shared P_合計タイトル As String = "合計"
    Public Shared P_DotokuWidth As Single = 0
    Public Shared P_TangenWidth As Single = 0
    Public Shared P_JisuuWidth As Single = 0
    Public Shared P_LineHeight As Single = 0

    ' 行事覧月横形式---------------------------------------------
    Public Shared P_月横最大月幅 As Single = 0
    Public Shared P_月横月高さ As Single = 0.5 / 2.54
    Public Shared P_月横科目幅 As Single = 0.5 / 2.54

    ' 行事覧月縦形式----------------------------------------------
    Public Shared P_月縦最大科目幅 As Single = 0
    Public Shared P_月縦科目高さ As Single = 0.5 / 2.54
    Public Shared P_月縦月幅 As Single = 0.5 / 2.54

    ' 全単元配当表形式-------------------------------------------
    Public Shared P_単元最小幅 As Single = 0.5 / 2.54
    Public Shared P_課題タイトル幅 As Single = 1.0 / 2.54

    ' 道徳時系列-----------------------------------------------
    Public Shared P_道徳時系列最大月幅 As Single = 0
    Public Shared P_道徳時系列月幅 As Single = 0
    Public Shared P_道徳時系列科目幅 As Single = 1.6 / 2.54
    Public Shared P_道徳時系列準拠幅 As Single = 1.8 / 2.54
    Public Shared P_道徳時系列フォント As Font = New Font("ＭＳ ゴシック", 7)
    Public Shared P_道徳時系列単元フォント As Font = New Font("ＭＳ ゴシック", 6)
    Public Shared P_道徳時系列月高さ As Single = 0.5 / 2.54
    Public Shared P_道徳時系列フッター高さ As Single = 0.7 / 2.54

    ' 道徳内容項目別-------------------------------------------
    Public Shared P_道徳内容項目別科目幅 As Single = 0
    Public Shared P_道徳内容項目別項目幅 As Single = 2.5 / 2.54
    Public Shared P_道徳内容項目別科目高さ As Single = 0.5 / 2.54
    Public Shared P_道徳内容項目別準拠高さ As Single = 0.5 / 2.54
    Public Shared P_道徳内容項目別フォント As Font = New Font("ＭＳ ゴシック", 7)
    Public Shared P_道徳内容項目別単元フォント As Font = New Font("ＭＳ ゴシック", 6)

    '--- Exporting
    Public Shared E_左余白 As Single = 7
    Public Shared E_右余白 As Single = 7
    ''' <summary>
    ''' 420 - 7 - 7 = 406, evaluated once and kept in the same units as the margins, with no
    ''' division by 25.4 as in the print sizes.
    ''' </summary>
    Public Shared E_横幅 As Single = 420 - E_左余白 - E_右余白
    Public Shared E_最小列幅mm As Single = 0.53
    Public Shared E_最小列幅pt As Single = 0.21
    Public Shared E_パネル科目幅 As Integer = 9
    Public Shared E_ColWidth As Single = 0
    Public Shared E_道徳最大列数 As Integer = 30
    Public Shared E_時数最大列数 As Integer = 20
    Public Shared E_DotokuWidth As Single = 0
    Public Shared E_TangenWidth As Single = 0
    Public Shared E_JisuuWidth As Single = 0

End Class
