Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通: プログラムの初期処理 (PrcInit) を一度だけ行い、作業フォルダと ODBC 設定を用意する。
''' </summary>
Public Module TestEnv
    ''' <summary>
    ''' Shared by every test in the process, so PrcInit runs once per process; test parallelization
    ''' is disabled for the assembly because tests also share the default form instances.
    ''' </summary>
    Private bInit As Boolean = False
    Public ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")

    ''' <summary>リポジトリの tests フォルダ</summary>
    Public Function TestsDir() As String
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs from the output folder toward the root until a folder holding odbc/odbc.ini is
        ' found; TrimEnd is needed because GetDirectoryName of a path ending in a separator would
        ' return that same folder.
        Do Until File.Exists(Path.Combine(sDir, "odbc", "odbc.ini"))
            sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return sDir
    End Function

    ''' <summary>PrcInit を一度呼び、unixODBC をテスト用 odbc.ini に向ける。</summary>
    Public Sub InitProgram()
        If bInit Then Return
        ' ODBCINI must be set before PrcInit so unixODBC reads the test file; it stays set for the
        ' whole process.
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(TestsDir(), "odbc", "odbc.ini"))
        PrcInit()
        ' The flag is set only after PrcInit returns, so if PrcInit throws, the next call tries
        ' again.
        bInit = True
    End Sub

    ''' <summary>プログラムのフォルダ (My.Application.Info.DirectoryPath)</summary>
    Public Function AppDir() As String
        Return Global.proSQLCommander.NET.My.MyProject.Application.Info.DirectoryPath
    End Function

    ''' <summary>空の作業フォルダを作る。</summary>
    Public Function NewWorkDir() As String
        ' The "N" format gives 32 hex digits with no hyphens, so each call gets a new folder under
        ' the temp path; the folder is not removed afterwards.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "sqlcmd_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>フォームの Private イベント処理を呼ぶ。</summary>
    Public Sub CallHandler(ByVal h_oForm As Form, ByVal h_sName As String, Optional ByVal h_oArgs As EventArgs = Nothing)
        ' Handlers take (sender, e), so the form is passed as the sender, and a missing argument
        ' becomes EventArgs.Empty.
        h_oForm.GetType().GetMethod(h_sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(h_oForm, New Object() {h_oForm, If(h_oArgs, EventArgs.Empty)})
    End Sub

    ''' <summary>モーダルで開く画面を、開いたときに h_oAct を行って閉じるようにしてから h_oRun を実行する。</summary>
    Public Sub WhenShown(ByVal h_oForm As Form, ByVal h_oAct As Action, ByVal h_oRun As Action)
        ' VisibleChanged fires on both show and hide, and the Visible check reacts only to
        ' showing; BeginInvoke delays the action and Close until the form's message loop runs, so
        ' a modal call inside h_oRun gets to return.
        Dim hClose As EventHandler = Sub(s, e)
                                         If h_oForm.Visible Then h_oForm.BeginInvoke(Sub()
                                                                                        h_oAct()
                                                                                        h_oForm.Close()
                                                                                    End Sub)
                                     End Sub
        AddHandler h_oForm.VisibleChanged, hClose
        Try
            h_oRun()
        Finally
            ' Removing the handler in Finally keeps later showings of the same form from being
            ' closed automatically.
            RemoveHandler h_oForm.VisibleChanged, hClose
        End Try
    End Sub

    ''' <summary>接続ダイアログを新しく開く (Load で SetInit が走る)。</summary>
    Public Function OpenConDialog() As frmSQLCmdCon
        InitProgram()
        MyProject.Forms.frmSQLCmdCon.Dispose()
        MyProject.Forms.frmSQLCmdCon.Show()
        ' Processes pending window messages so the newly shown dialog has finished loading before
        ' it is returned.
        Application.DoEvents()
        Return MyProject.Forms.frmSQLCmdCon
    End Function

    ''' <summary>接続ダイアログのファイルタブで接続する (接続ボタン)。ダイアログの文言を返す。h_bNoDsn: DB 選択が空 (データソースなし)。</summary>
    Public Function ConnectFile(ByVal h_iType As Integer, ByVal h_sFile As String, Optional ByVal h_sCopy As String = "", Optional ByVal h_bNoDsn As Boolean = False) As String
        Dim fCon = OpenConDialog()
        ' Index -1 clears the database selection, for the case with no data source.
        If h_bNoDsn Then fCon.cmbDb.SelectedIndex = -1
        ' Index 1 selects the file tab, and h_iType is an index into the file-type combo.
        fCon.TabCtrl.SelectedIndex = 1
        fCon.txtFile.Text = h_sFile
        fCon.cmbFle.SelectedIndex = h_iType
        fCon.txtCopy.Text = h_sCopy
        ConnectionStatus = 0
        CallHandler(fCon, "cmdCon_Click")
        Return fCon.lblMess.Text
    End Function

    ''' <summary>メイン画面の SQL 欄に書いて実行する (実行ボタン)。結果の画面は開いたら閉じる。</summary>
    Public Function RunSql(ByVal h_sSql As String) As String
        Dim fMain = MyProject.Forms.frmSQLCmdMain
        fMain.txtSQL.Text = h_sSql
        ' Clears any selection left from earlier input, so the whole text is in place with nothing
        ' selected when the button handler runs.
        fMain.txtSQL.SelectionLength = 0
        ' The action is empty: the results form only needs to be closed once it opens.
        WhenShown(MyProject.Forms.frmSQLCmdData, Sub()
                                                   End Sub, Sub() CallHandler(fMain, "cmdExec_Click"))
        Return fMain.lblMess.Text
    End Function

    ''' <summary>切断する (ConOff)。</summary>
    Public Sub Disconnect()
        ConOff()
        ConnectionStatus = -1
    End Sub

    ''' <summary>表の行を "列|列|..." の文字列にする。</summary>
    Public Function RowsText(ByVal h_oTbl As Data.DataTable) As String()
        ' Each row's values are joined with "|", so a row (1, "a") becomes "1|a"; DBNull turns
        ' into an empty field.
        Return h_oTbl.Rows.Cast(Of Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) v.ToString))).ToArray
    End Function
End Module
