Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通: プログラムの初期処理 (PrcInit) を一度だけ行い、作業フォルダと ODBC 設定を用意する。
''' </summary>
Public Module TestEnv
    Private bInit As Boolean = False

    ''' <summary>リポジトリの tests フォルダ</summary>
    Public Function TestsDir() As String
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(sDir, "odbc", "odbc.ini"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return sDir
    End Function

    ''' <summary>PrcInit を一度呼び、unixODBC をテスト用 odbc.ini に向ける。</summary>
    Public Sub InitProgram()
        If bInit Then Return
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(TestsDir(), "odbc", "odbc.ini"))
        PrcInit()
        bInit = True
    End Sub

    ''' <summary>空の作業フォルダを作る。</summary>
    Public Function NewWorkDir() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "sqlcmd_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>フォームを表示してイベントを処理させ、閉じる。</summary>
    Public Sub ShowAndClose(ByVal h_oForm As Form)
        h_oForm.Show()
        Application.DoEvents()
        h_oForm.Hide()
    End Sub
End Module
