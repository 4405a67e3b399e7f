Imports ComSys
Imports ComTeacher

''' <summary>
''' 色付けする分類項目(カテゴリー)または道徳の内容項目を選ぶコンボ。選ぶと N_Color が変わる
''' </summary>
Public Class NenkanSidoCombo
    Inherits ComControl.ComComboBox

    ''' <summary>
    ''' コンボの１項目
    ''' </summary>
    Public Class NenkanSidoComboItem
        ''' <summary>
        ''' ID 0 with an empty Name is the blank first entry that means no colouring.
        ''' </summary>
        Public Property ID As Integer = 0
        Public Property Name As String = String.Empty
        ' True = 分類項目、False = 道徳の内容項目
        Public Property Bunrui As Boolean = True

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Grade from the last Initialize, reused by Reset.
    ''' </summary>
    Private _Nen As Integer = 1

    '***************************************************************************
    '機能：項目の設定(先頭は空白 = 色付けなし)
    '   引数：blnBunrui : True 分類項目、False 学年の道徳内容項目
    '***************************************************************************
    Public Sub Initialize(ByVal SY As SY, ByVal TCN As TCN, ByVal intNen As Integer, ByVal blnBunrui As Boolean)
        _Nen = intNen
        Items.Clear()
        ' Index 0 is always the blank entry, with Bunrui matching the kind of list built.
        Items.Add(New NenkanSidoComboItem With {.Bunrui = blnBunrui})
        If blnBunrui Then
            For Each B As TC_BUNRUI_KOMOKU In TCN.L_TC_BUNRUI_KOMOKU
                Items.Add(New NenkanSidoComboItem With {.ID = B.BunruiId, .Name = B.BunruiNm, .Bunrui = True})
            Next
        Else
            For Each D As TC_DOTOKU_NAIYO_KOMOKU In TCN.L_TC_DOTOKU_NAIYO_KOMOKU.FindListByNen(intNen)
                Items.Add(New NenkanSidoComboItem With {.ID = D.DotokuId, .Name = D.Nerai & " " & D.Name, .Bunrui = False})
            Next
        End If
        ' Selecting the blank entry clears N_Color through OnSelectedIndexChanged.
        SelectedIndex = 0
    End Sub

    '***************************************************************************
    '機能：分類項目の読み直し(選択中の項目が残っていれば選び直す)
    '***************************************************************************
    Public Sub Reset(ByVal SY As SY, ByVal TCN As TCN)
        ' Reset always reloads a category list (blnBunrui True) for the grade in _Nen. The
        ' previous choice is found again by ID; if it is gone, the blank entry stays selected.
        Dim intId As Integer = If(N_Color Is Nothing, 0, N_Color.ID)
        Initialize(SY, TCN, _Nen, True)
        For i As Integer = 1 To Items.Count - 1
            If Items(i).ID = intId Then SelectedIndex = i
        Next
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' N_Color is set before the base raises SelectedIndexChanged, so handlers such as the
        ' panel's redraw already see the new item. The blank entry maps to Nothing.
        N_Color = If(SelectedIndex > 0, SelectedItem, Nothing)
        MyBase.OnSelectedIndexChanged(e)
    End Sub
End Class
