' Stand-in for the suite's ComDB library (global connection and loaded data), over the plain XML store.
Imports ComShare.GL

Namespace ComDB

    Public Class DBGlobal
        Public Shared G_DB As ComLib.DB.clsDB
        Public Shared G_SY As ComSys.SY
        Public Shared G_TC As ComTeacher.TC
        Public Shared P_DataFile As String

        ''' <summary>環境変数を読み、データファイルから共通データを読み込む</summary>
        Public Shared Sub Setup()
            Dim dir As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
            P_DataFile = If(Environment.GetEnvironmentVariable("NENKAN_DATA"), IO.Path.Combine(dir, "zenko.xml"))
            Path.P_FixPass = If(Environment.GetEnvironmentVariable("NENKAN_FIX"), IO.Path.Combine(dir, "fix.xml"))
            clsGlobal.G_ちょこざい = (Environment.GetEnvironmentVariable("NENKAN_CHOKOZAI") = "1")

            G_DB = New ComLib.DB.clsDB
            G_DB.Connect()
            clsGlobal.G_Nendo = CInt(G_DB.DS.Tables("SY_NENDO").Rows(0)("Nendo"))
            G_SY = New ComSys.SY(G_DB)
            G_TC = New ComTeacher.TC(G_DB)
            clsGlobal.C_TCN = New ComTeacher.TCN
            clsGlobal.C_TCN.ProcNew(ComShare.CS.clsCst.メニューNO.年間指導計画, G_DB, G_SY, G_TC, "ZENKO", 0, False, False)
            clsGlobal.C_CL = New ComClass.CL
            clsGlobal.C_CL.LoadData("ZENKO", String.Empty, ComShare.CS.clsCst.メニューNO.年間指導計画)
            G_DB.DisConnect(True)
        End Sub
    End Class

End Namespace
