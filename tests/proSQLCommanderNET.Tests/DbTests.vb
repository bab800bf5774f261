Imports System.Data.Odbc
Imports System.IO

''' <summary>データベース (ODBC, PostgreSQL): 接続, SELECT, DML, 補助, 切断, フィルタ, ソート, 出力</summary>
Public Class DbTests
    ''' <summary>
    ''' The text before the colon is the DSN name that ConnectDb also uses directly.
    ''' ConnectSavesAndRestoresConnection expects the whole string to come back unchanged in both
    ''' the connection list and the dialog's combo box.
    ''' </summary>
    Private Const DSN As String = "SQLCMD_TEST:PostgreSQL Unicode"

    ''' <summary>テスト用の表 items を作り直し、ダイアログから接続する。</summary>
    Private Function ConnectDb(Optional ByVal h_sPass As String = "sqlcmd") As String
        InitProgram()
        ' A separate OdbcConnection drops and rebuilds items before the dialog connects. Every
        ' test therefore starts from the same three rows (1 pen 5, 2 ink 12, 3 nib 7), whatever
        ' INSERT, UPDATE or DELETE an earlier test ran.
        Using oCon As New OdbcConnection("dsn=SQLCMD_TEST;uid=sqlcmd;pwd=sqlcmd")
            oCon.Open()
            For Each sSql As String In {"DROP TABLE IF EXISTS items", "CREATE TABLE items (id integer, name varchar(10), qty integer)",
                                        "INSERT INTO items VALUES (1, 'pen', 5), (2, 'ink', 12), (3, 'nib', 7)"}
                Call New OdbcCommand(sSql, oCon).ExecuteNonQuery()
            Next
        End Using
        Dim fCon = OpenConDialog()
        ' Reset before connecting so that a 1 left over from an earlier test cannot satisfy a
        ' caller's ConnectionStatus = 1 check.
        ConnectionStatus = 0
        FillAndConnect(fCon, h_sPass)
        ' The dialog's message is returned so that callers can pass it as the failure text of
        ' their assertion, or match the error it holds.
        Return fCon.lblMess.Text
    End Function

    ''' <summary>接続ダイアログのデータベースタブに書いて 接続 を押す。</summary>
    Private Sub FillAndConnect(ByVal h_fCon As frmSQLCmdCon, ByVal h_sPass As String)
        h_fCon.TabCtrl.SelectedIndex = 0
        h_fCon.cmbDb.Text = DSN
        h_fCon.txtUser.Text = "sqlcmd"
        h_fCon.txtPass.Text = h_sPass
        CallHandler(h_fCon, "cmdCon_Click")
    End Sub

    ''' <summary>メイン画面のキー操作</summary>
    Private Sub MainKey(ByVal h_iKey As Keys)
        ' Modifiers are OR'd into the key value, for example Keys.Control Or Keys.T, just as a
        ' real KeyDown would carry them.
        CallHandler(MyProject.Forms.frmSQLCmdMain, "frmSQLCmdMain_KeyDown", New KeyEventArgs(h_iKey))
    End Sub

    ''' <summary>接続と切断: 接続一覧に保存され、次の起動で DSN・ユーザー・パスワード・SQL が戻る。</summary>
    <Fact>
    Public Sub ConnectSavesAndRestoresConnection()
        InitProgram()
        Dim sList As String = Path.Combine(AppDir(), "lstSQLCommander.CON.txt")
        ' The list file is deleted first, so the later ReadAllLines check proves that exactly one
        ' entry was written by this connection.
        File.Delete(sList)
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        ' The caption ends with the DSN name before the colon, in brackets.
        Assert.EndsWith("/[SQLCMD_TEST]", MyProject.Forms.frmSQLCmdMain.Text)
        Assert.Contains(g_clsConData.g_tblInfo, Function(t) t.g_sTblName = "items")
        Assert.Equal({"<" & DSN & ">:=<sqlcmd>/<sqlcmd><RE>"}, File.ReadAllLines(sList))

        ' The SQL is set before disconnecting, with a CRLF inside it. The later check proves that
        ' the multi-line text is saved with the connection and restored when the dialog is opened
        ' again.
        MyProject.Forms.frmSQLCmdMain.txtSQL.Text = "select name" & vbCrLf & "from items"
        ' While connected, the main window's connect button acts as disconnect. Afterwards its
        ' caption returns to 接続.
        CallHandler(MyProject.Forms.frmSQLCmdMain, "cmdCon_Click")
        Assert.Equal("切断しました。", MyProject.Forms.frmSQLCmdMain.lblMess.Text)
        Assert.Equal("接続", MyProject.Forms.frmSQLCmdMain.cmdCon.Text)

        ' The SQL box is cleared first, so the equality check below can only pass if opening the
        ' dialog restored the text from the saved list.
        MyProject.Forms.frmSQLCmdMain.txtSQL.Text = ""
        Dim fCon = OpenConDialog()
        Assert.Equal({DSN, "sqlcmd", "sqlcmd"}, {fCon.cmbDb.Text, fCon.txtUser.Text, fCon.txtPass.Text})
        Assert.Equal("select name" & vbCrLf & "from items", MyProject.Forms.frmSQLCmdMain.txtSQL.Text)
        fCon.Hide()
    End Sub

    ''' <summary>接続の誤り: パスワードなし、パスワード違い。</summary>
    <Fact>
    Public Sub ConnectErrorsShowMessage()
        ' An empty password is stopped before any ODBC call. A wrong password reaches ChkOdbcCon
        ' and fails there. Each ConnectDb call rebuilds the table first.
        Assert.Contains("パスワードが指定されていません。", ConnectDb(""))
        Assert.Contains("データ接続に失敗しました。 /clsConData.ChkOdbcCon() でエラーが発生しました。", ConnectDb("wrong"))
        Assert.NotEqual(1, CInt(ConnectionStatus))
        MyProject.Forms.frmSQLCmdCon.Hide()
    End Sub

    ''' <summary>SELECT と INSERT/UPDATE/DELETE (SQL の誤りはメッセージ)。</summary>
    <Fact>
    Public Sub SelectAndDmlRun()
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        ' A leading "--" comment line and LF-only line breaks are accepted in the SQL text.
        Assert.Equal("3行 が選択されました。", RunSql("-- all" & vbLf & "select * from items" & vbLf & "order by id"))
        Assert.Equal({"1|pen|5", "2|ink|12", "3|nib|7"}, RowsText(ResultDataSet.Tables(0)))
        Assert.Equal("items", g_sTblName)
        Assert.Equal({"id", "name", "qty"}, Enumerable.Range(1, 3).Select(Function(i) g_clsConData.g_fldInfo(i).g_sFldName).ToArray)
        ' Index 0 of g_fldInfo is not counted here: the fields of items are at 1 to 3, and their
        ' sizes must sum to g_RecSze.
        Assert.Equal(g_clsConData.g_fldInfo(1).g_iFldSizN + g_clsConData.g_fldInfo(2).g_iFldSizN + g_clsConData.g_fldInfo(3).g_iFldSizN, CInt(g_RecSze))
        ' 項目の型指定モード (ptyFldKata) でも表に読み込む
        g_clsConData.ptyFldKata = True
        sMess = RunSql("select * from items")
        ' The flag is turned off again before the assertion. A failing check then cannot leave the
        ' type mode switched on for later tests.
        g_clsConData.ptyFldKata = False
        Assert.Equal("3行 が選択されました。", sMess)

        Assert.StartsWith("1行 が正常に追加されました。", RunSql("INSERT INTO items VALUES (4, 'cap', 1)"))
        ' After the insert, ids 3 and 4 are greater than 2, so exactly 2 rows are updated.
        Assert.StartsWith("2行 が正常に更新されました。", RunSql("UPDATE items SET qty = 0 WHERE id > 2"))
        Assert.StartsWith("1行 が正常に削除されました。", RunSql("DELETE FROM items WHERE id = 1"))
        ' The row with id 1 was deleted just above, so this select finds nothing.
        Assert.Equal("データが選択されませんでした。", RunSql("select * from items where id = 1"))
        Assert.StartsWith("ＳＱＬ発行に失敗しました。-Update /clsConData.ExeOdbcCmd() でエラーが発生しました。", RunSql("UPDATE nosuch SET a = 1"))
        Disconnect()
    End Sub

    ''' <summary>Ctrl+T (表の一覧), Ctrl+F (列の一覧) はカーソル位置に名前を入れ、Ctrl+B は各行 (LF 改行も) のコメントを切り替える。</summary>
    <Fact>
    Public Sub EditorHelpersInsertNames()
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        Dim txtSQL = MyProject.Forms.frmSQLCmdMain.txtSQL
        txtSQL.Text = "select  from "
        ' The caret is at the end, after "from ", so the chosen table name is appended there.
        txtSQL.SelectionStart = txtSQL.TextLength
        Dim fTbl = MyProject.Forms.frmSQLCmdTbl
        ' The first action picks "items" in the table list; the second presses Ctrl+T. The check
        ' below shows where the name lands.
        WhenShown(fTbl, Sub() fTbl.lstTbl.SelectedItem = fTbl.lstTbl.Items.Cast(Of Object).First(Function(o) o.ToString = "items"),
                  Sub() MainKey(Keys.Control Or Keys.T))
        Assert.Equal("select  from items", txtSQL.Text)

        ' A select is run first so that the field list has the columns of items to offer.
        RunSql("select * from items")
        txtSQL.Text = "select  from items"
        ' "select " is 7 characters long, so index 7 falls between the two spaces. The chosen
        ' names "id,qty" go in there, giving "select id,qty from items".
        txtSQL.SelectionStart = 7
        Dim fFld = MyProject.Forms.frmSQLCmdFld
        WhenShown(fFld, Sub()
                            ' Items 0 and 2 are id and qty, and they are inserted joined by a
                            ' comma.
                            fFld.lstFld.SetSelected(0, True)
                            fFld.lstFld.SetSelected(2, True)
                        End Sub, Sub() MainKey(Keys.Control Or Keys.F))
        Assert.Equal("select id,qty from items", txtSQL.Text)

        txtSQL.Text = "select id,qty" & vbLf & "from items"
        MainKey(Keys.Control Or Keys.A)
        MainKey(Keys.Control Or Keys.B)
        ' Lines that came in with LF come back joined by CRLF, each with a "--" in front.
        Assert.Equal("--select id,qty" & vbCrLf & "--from items", txtSQL.Text)
        MainKey(Keys.Control Or Keys.A)
        MainKey(Keys.Control Or Keys.B)
        Assert.Equal("select id,qty" & vbCrLf & "from items", txtSQL.Text)
        ' コメントでない行は、コメントを外すときもそのまま残る
        txtSQL.Text = "--select id" & vbLf & "from items"
        MainKey(Keys.Control Or Keys.A)
        MainKey(Keys.Control Or Keys.B)
        Assert.Equal("select id" & vbCrLf & "from items", txtSQL.Text)
        Disconnect()
    End Sub

    ''' <summary>切断の後、メイン画面の 接続 から接続し直すと、ダイアログが閉じたときに 実行 が使え 終了 は使えない。</summary>
    <Fact>
    Public Sub ReconnectFromMainWindowSetsButtons()
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        Dim fMain = MyProject.Forms.frmSQLCmdMain
        CallHandler(fMain, "cmdCon_Click")
        ' Once disconnected, Exec is disabled until the reconnect below.
        Assert.False(fMain.cmdExec.Enabled)
        Dim fCon = MyProject.Forms.frmSQLCmdCon
        ' The dialog is filled and connected while it is shown, after the main window's connect
        ' button opens it.
        WhenShown(fCon, Sub() FillAndConnect(fCon, "sqlcmd"), Sub() CallHandler(fMain, "cmdCon_Click"))
        Assert.True(ConnectionStatus = 1, fCon.lblMess.Text)
        Assert.True(fMain.cmdExec.Enabled And Not fMain.cmdEnd.Enabled)
        Disconnect()
    End Sub

    ''' <summary>フィルタ, ソート, 出力 (CSV/TXT/SQL): 画面どおりの行が既定のオプションで出る (数値の列は数値、負の数も)。</summary>
    <Fact>
    Public Sub FilterSortAndExportFollowTheGrid()
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        ' Setting id to -2 gives a negative number for the exports below to format.
        RunSql("UPDATE items SET id = -2 WHERE id = 2")
        RunSql("select * from items")
        Dim fData = MyProject.Forms.frmSQLCmdData
        Dim fFil = MyProject.Forms.frmSQLCmdFilter
        Dim fSrt = MyProject.Forms.frmSQLCmdSort
        Dim sDir As String = NewWorkDir()
        Try
            fFil.txtSQL.Text = "qty > 100"
            CallHandler(fFil, "cmdExec_Click")
            ' A filter that matches nothing reports on the filter form. A filter that matches
            ' reports on the data form instead, as the next check shows.
            Assert.Equal("データフィルタされたデータはありませんでした。", fFil.lblMess.Text)
            fFil.txtSQL.Text = "qty > 5"
            CallHandler(fFil, "cmdExec_Click")
            Assert.Equal("2件のデータがフィルタ選択されました。", fData.txtMess.Text)

            fSrt.txtSQL.Text = "nosuch desc"
            CallHandler(fSrt, "cmdExec_Click")
            Assert.StartsWith("データソートに失敗しました。", fSrt.lblMess.Text)
            fSrt.txtSQL.Text = "qty"
            CallHandler(fSrt, "cmdExec_Click")
            ' The sort works on the filtered view. Pen (qty 5) is already gone, so sorting by qty
            ' ascending gives nib 7 and then ink 12.
            Assert.Equal({"3|nib|7", "-2|ink|12"}, CType(fData.grdData.DataSource, Data.DataView).Cast(Of Data.DataRowView).Select(Function(r) String.Join("|", r.Row.ItemArray)).ToArray)

            Dim fExp = MyProject.Forms.frmSQLCmdExp
            fExp.Show()
            ' Each pair holds a bad output path and the message it must produce: an empty name,
            ' and a file in a folder that does not exist.
            For Each sErr As String() In {New String() {"", "出力先ファイル名を指定してください。"},
                                         New String() {Path.Combine(sDir, "none", "x.csv"), "出力先フォルダが存在しません。"}}
                fExp.txtExpFile.Text = sErr(0)
                CallHandler(fExp, "cmdExp_Click")
                Assert.Equal(sErr(1), fExp.lblMess.Text)
            Next
            fExp.txtExpFile.Text = Path.Combine(sDir, "out.csv")
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("2件のデータを出力しました。", fExp.lblMess.Text)
            ' Numbers are right-aligned to 10 characters without quotes; text is quoted. For
            ' example, "-2" becomes 8 spaces followed by -2.
            Assert.Equal({"""id"",""name"",""qty""", "         3,""nib"",         7", "        -2,""ink"",        12"},
                         File.ReadAllLines(Path.Combine(sDir, "out.csv"), SJIS))
            ' Exporting again to the same path is refused, and the existing file stays as it is.
            CallHandler(fExp, "cmdExp_Click")
            Assert.Equal("出力先ファイルが既に存在します。", fExp.lblMess.Text)

            fExp.rdoExpDat.Checked = True
            CallHandler(fExp, "cmdExp_Click")
            ' Each number is 10 characters with zeros, and a negative one puts its sign first: -2
            ' becomes "-000000002". Names are kept at 3 characters, with no separators and no line
            ' breaks.
            Assert.Equal("0000000003nib0000000007-000000002ink0000000012", File.ReadAllText(Path.Combine(sDir, "out.txt"), SJIS))
            fExp.rdoExpIns.Checked = True
            CallHandler(fExp, "cmdExp_Click")
            ' The table name and column list come from the last select, and numeric values go out
            ' without quotes.
            Assert.Equal({"INSERT INTO items (id,name,qty)  VALUES (3,'nib',7);", "INSERT INTO items (id,name,qty)  VALUES (-2,'ink',12);"},
                         File.ReadAllLines(Path.Combine(sDir, "out.sql"), SJIS))
            CallHandler(fExp, "cmdEnd_Click")
        Finally
            ' The data form is closed and the connection dropped even when a check fails, so later
            ' tests start disconnected.
            fData.Close()
            Disconnect()
        End Try
    End Sub

    ''' <summary>LINQ: where の問合せで行を絞り、構文誤りは (行:桁) ERR: のメッセージ。
    ''' LINQ の結果がフィルタで無くなったとき、LINQ が失敗したときの出力はその旨を表示する。</summary>
    <Fact>
    Public Sub LinqQueryFiltersGrid()
        Dim sMess As String = ConnectDb()
        Assert.True(ConnectionStatus = 1, sMess)
        RunSql("select * from items")
        Dim fLnq = MyProject.Forms.frmSQLCmdLinq
        Dim fExp = MyProject.Forms.frmSQLCmdExp
        Dim sDir As String = NewWorkDir()
        Try
            MyProject.Forms.frmSQLCmdFilter.txtSQL.Text = "qty > 5"
            CallHandler(MyProject.Forms.frmSQLCmdFilter, "cmdExec_Click")
            ' The filter qty > 5 runs first, so @DATA holds only ink 12 and nib 7. Adding name =
            ' "nib" leaves one row.
            fLnq.txtSQL.Text = "from r in @DATA where (int)r[""qty""] > 5 and (string)r[""name""] = ""nib"" select r"
            CallHandler(fLnq, "cmdExec_Click")
            Assert.Equal("1件のデータがＬＩＮＱ抽出されました。", fLnq.lblMess.Text)
            ' The flag shows that the LINQ rows, not the grid, are what the export below writes.
            Assert.True(UseLinqSql)
            Assert.Equal({"3|nib|7"}, RowsText(LinqRows.CopyToDataTable))
            fExp.Show()
            fExp.txtExpFile.Text = Path.Combine(sDir, "out1.csv")
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("1件のデータを出力しました。", fExp.lblMess.Text)

            ' Pen has qty 5, but the earlier filter already removed it, so this query finds no
            ' rows.
            fLnq.txtSQL.Text = "from r in @DATA where (int)r[""qty""] < 6 select r"
            CallHandler(fLnq, "cmdExec_Click")
            Assert.Equal("ＬＩＮＱ抽出されたデータはありませんでした。", fLnq.lblMess.Text)
            fExp.txtExpFile.Text = Path.Combine(sDir, "out2.csv")
            CallHandler(fExp, "cmdExp_Click")
            ' An empty LINQ result gives a message and no file, which is checked below.
            Assert.Equal("出力するデータがありません。", fExp.lblMess.Text)

            ' "wher" is a syntax error. The message begins with the line and column in brackets,
            ' as (001:0nn).
            fLnq.txtSQL.Text = "from r in @DATA wher r select r"
            CallHandler(fLnq, "cmdExec_Click")
            Assert.Matches("^\(001:0\d\d\) ERR:", fLnq.lblMess.Text)
            fExp.txtExpFile.Text = Path.Combine(sDir, "out3.csv")
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("データ出力に失敗しました。", fExp.lblMess.Text)
            ' Neither the empty result nor the failed query may leave an output file behind.
            Assert.False(File.Exists(Path.Combine(sDir, "out2.csv")) Or File.Exists(Path.Combine(sDir, "out3.csv")))
            CallHandler(fExp, "cmdEnd_Click")
        Finally
            MyProject.Forms.frmSQLCmdData.Close()
            Disconnect()
        End Try
    End Sub

End Class
