''' <summary>
''' 起動処理：スイートの共通データを読み込んでから年間指導計画画面を開く
''' </summary>
Public Module StartUp
    Public Sub Main()
        Application.EnableVisualStyles()
        ' Shared database settings are prepared before the main form is created.
        ComDB.DBGlobal.Setup()
        Application.Run(New F_NenkanSido)
    End Sub
End Module
