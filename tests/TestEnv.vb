Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テストの起動：見本データを一時フォルダに写して、プログラムと同じ手順で共通データを読み込む
''' </summary>
Public Module TestEnv
    Public Sub Start()
        ' A fresh GUID-named folder each call keeps runs apart, so File.Copy (which does not
        ' overwrite) finds no existing files.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "nenkan_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' Sample data is read from the "data" folder beside the test assembly.
        Dim src As String = Path.Combine(Path.GetDirectoryName(GetType(TestEnv).Assembly.Location), "data")
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        ' These process-wide variables name the temporary copies and are set before Setup is
        ' called.
        Environment.SetEnvironmentVariable("NENKAN_DATA", Path.Combine(dir, "zenko.xml"))
        Environment.SetEnvironmentVariable("NENKAN_FIX", Path.Combine(dir, "fix.xml"))
        ComDB.DBGlobal.Setup()
    End Sub

    ''' <summary>Start の後、画面を開いて ModuleInitialize まで済ませる</summary>
    Public Function OpenForm() As F_NenkanSido
        ' Start runs first, so setup is done before the form exists.
        Start()
        Dim f As New F_NenkanSido
        f.Show()
        ' Pending window messages are processed before the form is returned.
        Application.DoEvents()
        Return f
    End Function
End Module
