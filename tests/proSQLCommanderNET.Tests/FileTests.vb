Imports System.IO

''' <summary>データファイル接続, SELECT (ファイル), INI/COB, スキーマ設定</summary>
Public Class FileTests

    ''' <summary>
    ''' The copybook is always written as rec.cob in Shift-JIS, so a work folder holds one copybook
    ''' at a time.
    ''' </summary>
    Private Function MakeCopybook(ByVal h_sDir As String, ByVal ParamArray h_sLines() As String) As String
        Dim sFile As String = Path.Combine(h_sDir, "rec.cob")
        File.WriteAllLines(sFile, h_sLines, SJIS)
        Return sFile
    End Function

    ''' <summary>固定長 (型0): スキーマ、_cl 複写、レコード長、項目の切り出し。</summary>
    <Fact>
    Public Sub FixedLengthFileConnectsWithCopybook()
        Dim sDir As String = NewWorkDir()
        Dim sCopy As String = MakeCopybook(sDir,
            "000100 01  REC.",
            "000200     03  CODE      PIC X(4).",
            "000300     03  NAME      PIC N(2).",
            "000400     03  QTY       PIC 9(3).")
        Dim sDat As String = Path.Combine(sDir, "rec.dat")
        ' There are two records of 11 bytes each and no line break between them. CODE takes 4
        ' bytes, NAME is PIC N(2) so 2 double-byte characters make 4 bytes, and QTY takes 3.
        File.WriteAllBytes(sDat, SJIS.GetBytes("A001日本012B002漢字345"))

        Dim sMess As String = ConnectFile(0, sDat, sCopy)
        Assert.True(ConnectionStatus = 1, sMess)
        ' 4 + 4 + 3 gives 11, so the record size comes from the copybook, not from the file.
        Assert.Equal(11, g_clsConData.ptyRecSize)
        ' The _cl copy splits the byte stream every 11 bytes and ends each record with CRLF.
        Assert.Equal("A001日本012" & vbCrLf & "B002漢字345" & vbCrLf, File.ReadAllText(Path.Combine(sDir, "rec_cl.dat"), SJIS))
        Dim sIni() As String = File.ReadAllLines(Path.Combine(sDir, "schema.ini"), SJIS)
        Assert.Equal("[rec_cl.dat]", sIni(0))
        Assert.Contains("Format=FixedLength", sIni)
        ' A PIC N item is sized in bytes (N(2) gives 4), and a 9 picture becomes Integer.
        Assert.Equal({"Col1=CODE Char Width 4", "Col2=NAME Char Width 4", "Col3=QTY Integer Width 3"}, sIni.Where(Function(s) s Like "Col#*").ToArray)
        ' The copybook path is stored in upper case as the value after "=" on the last line of the
        ' list.
        Assert.Equal(sCopy.ToUpper, File.ReadAllLines(Path.Combine(AppDir(), "lstSQLCommander.CPY.txt")).Last.Split("="c)(1))

        ' 結果の画面でセルに入ると、状態行に位置・レコード長・オフセット:長さ・項目・型・値・16進が出る
        Dim fData = MyProject.Forms.frmSQLCmdData
        Dim sStatus As String = ""
        ' Only B002 (QTY 345) passes QTY > 100, because A001 has 12.
        MyProject.Forms.frmSQLCmdMain.txtSQL.Text = "select * from @FILE where QTY > 100"
        WhenShown(fData, Sub()
                             ' Column 1 of row 0 is the NAME cell of the single result row.
                             fData.grdData.CurrentCell = fData.grdData(1, 0)
                             sStatus = fData.txtMess.Text
                         End Sub, Sub() CallHandler(MyProject.Forms.frmSQLCmdMain, "cmdExec_Click"))
        Assert.Equal("1行 が選択されました。", MyProject.Forms.frmSQLCmdMain.lblMess.Text)
        ' [004：004] is offset 4 (after the 4 bytes of CODE) and length 4. The bracketed hex is the
        ' UTF-16 code units of the two characters.
        Assert.Equal("1/1ﾚｺｰﾄﾞ     ﾚｺｰﾄﾞ長:11 [004：004]     NAME X(004)     漢字 [6F22 5B57]", sStatus)
        Assert.Equal({"B002|漢字|345"}, RowsText(ResultDataSet.Tables(0)))
        ' Entry 0 holds the whole record length, 11, rather than a field.
        Assert.Equal(11, g_clsConData.g_fldInfo(0).g_iFldSizN)

        Disconnect()
        ' Disconnecting removes both generated files: the _cl copy and schema.ini.
        Assert.False(File.Exists(Path.Combine(sDir, "rec_cl.dat")))
        Assert.False(File.Exists(Path.Combine(sDir, "schema.ini")))
    End Sub

    ''' <summary>改行付き固定長 (型1) とスキーマ設定画面: 更新した値が次の schema.ini に出る。</summary>
    <Fact>
    Public Sub SchemaSettingsGoIntoNextSchemaFile()
        InitProgram()
        Dim sDir As String = NewWorkDir()
        ' Lines with blank sequence columns parse just like those with numbers.
        Dim sCopy As String = MakeCopybook(sDir, "       01  REC.", "           05  CODE  PIC XX.", "           05  QTY   PIC 99.")
        Dim sDat As String = Path.Combine(sDir, "rec.txt")
        ' Type 1 reads records ended by LF.
        File.WriteAllText(sDat, "AB12" & vbLf & "CD34" & vbLf, SJIS)
        Dim fSet = MyProject.Forms.frmSQLCmdSet
        Try
            fSet.Show()
            ' Settings made before connecting appear in the next schema.ini as ColNameHeader=True
            ' and CharacterSet=ANSI.
            fSet.cmbChr.Text = "ANSI"
            fSet.cmbHed.Text = "True"
            CallHandler(fSet, "cmdExec_Click")
            Assert.Equal("スキーマ設定を更新しました。", fSet.lblMess.Text)
            CallHandler(fSet, "cmdEnd_Click")

            Dim sMess As String = ConnectFile(1, sDat, sCopy)
            Assert.True(ConnectionStatus = 1, sMess)
            Dim sIni() As String = File.ReadAllLines(Path.Combine(sDir, "schema.ini"), SJIS)
            Assert.Equal({"[rec.txt]", "ColNameHeader=True", "Format=FixedLength", "FixedFormat=RaggedEdge", "CharacterSet=ANSI", "MaxScanRows=0",
                          "Col1=CODE Char Width 2", "Col2=QTY Integer Width 2"}, sIni)
            ' With the header on, "AB12" is taken as the header, so only CD is returned.
            Assert.Equal("1行 が選択されました。", RunSql("select CODE from @FILE"))
            Assert.Equal({"CD"}, RowsText(ResultDataSet.Tables(0)))
        Finally
            ' The defaults are restored even on failure, because CopybookAndSchemaExport expects
            ' CharacterSet=OEM and ColNameHeader=False in its output.
            g_clsCreSche.ptySchChr = "OEM"
            g_clsCreSche.ptySchHed = "False"
            Disconnect()
        End Try
    End Sub

    ''' <summary>PIC 句の書き方ごとの属性と長さ (clsGetCopy / clsCreSche)。</summary>
    <Fact>
    Public Sub CopybookPictureFormsGiveWidths()
        InitProgram()
        Dim sDir As String = NewWorkDir()
        Dim sCopy As String = MakeCopybook(sDir,
            "000100 01  REC.",
            "000200*    03  OLD       PIC X(99).",
            "000300     03  GRP.",
            "000400         05  A     PIC X(10).",
            "000500         05  B     PIC 999.",
            "000600         05  C     PIC S9(5)V99.",
            "000700     03  D         PIC XXX.",
            "000800     03  E         PIC N(3).",
            "000900     03  F         PIC S9(7) COMP-3.",
            "001000     03  G         PIC 9(4) USAGE PACKED-DECIMAL.",
            "001100     03  FILLER    PIC X(2).",
            "001200     03  " & StrConv("名前", VbStrConv.Wide) & "  PIC  ?(005).")
        Dim sDat As String = Path.Combine(sDir, "rec.txt")
        ' The data file is empty because this test only builds the schema and checks the record
        ' size.
        File.WriteAllText(sDat, "")
        g_clsCreSche.Clear()
        g_clsCreSche.ptyConMode = 111
        g_clsCreSche.ptyCpyFile = sCopy
        g_clsCreSche.ptyDatFile = sDat
        g_clsCreSche.ptySchFile = Path.Combine(sDir, "out.ini")
        Assert.True(g_clsCreSche.ChkAllPropaty() And g_clsCreSche.CreScheFile(), g_clsCreSche.ptyErrMess)
        ' The commented line OLD and the group GRP give no column. C S9(5)V99 counts 7 digits, and
        ' E N(3) takes 6 bytes. Packed items take digits/2+1 bytes: F 7 digits gives 4 and G 4
        ' digits gives 3. FILLER is numbered after its column as FILLER8.
        Assert.Equal({"Col1=A Char Width 10", "Col2=B Integer Width 3", "Col3=C Integer Width 7", "Col4=D Char Width 3",
                      "Col5=E Char Width 6", "Col6=F Char Width 4", "Col7=G Char Width 3", "Col8=FILLER8 Char Width 2",
                      "Col9=名前 Char Width 5"},
                     File.ReadAllLines(Path.Combine(sDir, "out.ini"), SJIS).Where(Function(s) s Like "Col#*").ToArray)
        ' 10+3+7+3+6+4+3+2+5 = 43.
        Assert.Equal(43, g_clsCreSche.ptyRecSize)
    End Sub

    ''' <summary>接続の誤り: コピー句なし、ファイルなし、種類の未選択はメッセージで止まる。</summary>
    <Fact>
    Public Sub FileConnectErrorsShowMessage()
        Dim sDir As String = NewWorkDir()
        Dim sDat As String = Path.Combine(sDir, "rec.dat")
        File.WriteAllText(sDat, "AB12")
        ' Type 0 with a missing copybook fails in the schema step, before any data is read.
        Assert.Contains("スキーマ設定に失敗しました。 /指定されたコピー句ファイルが見つかりません。", ConnectFile(0, sDat, Path.Combine(sDir, "none.cob")))
        ' Type 2 with a missing data file.
        Assert.Contains("指定されたデータファイルが見つかりません。", ConnectFile(2, Path.Combine(sDir, "none.csv")))
        ' A type of -1 selects no kind and fails the parameter check.
        Assert.Contains("スキーマ設定に失敗しました。 /パラメータチェックが未定義。", ConnectFile(-1, sDat))
        Assert.NotEqual(1, CInt(ConnectionStatus))
        MyProject.Forms.frmSQLCmdCon.Hide()
    End Sub

    ''' <summary>CSV: 見出しあり (121) と なし (120, F1..)、TOP / WHERE / ORDER BY (数値だけの列は数値の順)。DB 選択が空でも接続する。</summary>
    <Fact>
    Public Sub CsvFilesConnectWithAndWithoutHeader()
        Dim sDir As String = NewWorkDir()
        Dim sCsv As String = Path.Combine(sDir, "fruit.csv")
        ' The second name is quoted and contains a comma, so it must stay one field.
        File.WriteAllText(sCsv, "ID,NAME,QTY" & vbCrLf & "1,りんご,5" & vbCrLf & "2,""み,かん"",12" & vbCrLf & "3,ぶどう,7" & vbCrLf, SJIS)
        Try
            Dim sMess As String = ConnectFile(3, sCsv)
            Assert.True(ConnectionStatus = 1, sMess)
            ' Excluding ID 1 leaves two rows. The columns come back in the select-list order NAME,
            ' ID, sorted by NAME descending.
            Assert.Equal("2行 が選択されました。", RunSql("select top 2 NAME, ID from @FILE where ID <> '1' order by NAME desc"))
            Assert.Equal({"み,かん|2", "ぶどう|3"}, RowsText(ResultDataSet.Tables(0)))
            ' QTY holds only numbers, so it sorts as 5, 7, 12 rather than as text, which would put
            ' 12 first.
            RunSql("select QTY from @FILE order by QTY")
            Assert.Equal({"5", "7", "12"}, RowsText(ResultDataSet.Tables(0)))
            Disconnect()

            ' Without a header the title line becomes row 1, so 4 rows come back, in columns F1 to
            ' F3.
            sMess = ConnectFile(2, sCsv, h_bNoDsn:=True)
            Assert.True(ConnectionStatus = 1, sMess)
            Assert.Equal("4行 が選択されました。", RunSql("select * from @FILE"))
            Assert.Equal({"F1", "F2", "F3"}, ResultDataSet.Tables(0).Columns.Cast(Of Data.DataColumn).Select(Function(c) c.ColumnName).ToArray)
            ' F1 contains "ID", so it is a text column, and the comparison with 'x' simply matches
            ' nothing.
            Assert.Equal("データが選択されませんでした。", RunSql("select * from @FILE where F1 = 'x'"))
        Finally
            Disconnect()
        End Try
    End Sub

    ''' <summary>HTML (171): 表題が表名になり、表の行が読める。</summary>
    <Fact>
    Public Sub HtmlTableConnects()
        Dim sDir As String = NewWorkDir()
        Dim sHtm As String = Path.Combine(sDir, "sales.html")
        File.WriteAllText(sHtm, "<html><head><title>Sales</title></head><body><table>" &
                          "<tr><th>ITEM</th><th>QTY</th></tr><tr><td>pen</td><td>3</td></tr><tr><td>ink &amp; nib</td><td>9</td></tr></table></body></html>")
        Try
            Dim sMess As String = ConnectFile(8, sHtm)
            Assert.True(ConnectionStatus = 1, sMess)
            ' The page title, upper-cased, becomes the sheet name.
            Assert.Equal("SALES", g_SheetNm)
            Assert.Equal("1行 が選択されました。", RunSql("select ITEM from @FILE where QTY = '9'"))
            ' &amp; is decoded in the selected value.
            Assert.Equal({"ink & nib"}, RowsText(ResultDataSet.Tables(0)))
        Finally
            Disconnect()
        End Try
    End Sub

    ''' <summary>XML (140): SQL は接続で決まり、SQL 欄は使えない。</summary>
    <Fact>
    Public Sub XmlFileConnectsWithFixedSql()
        Dim sDir As String = NewWorkDir()
        Dim sXml As String = Path.Combine(sDir, "items.xml")
        File.WriteAllText(sXml, "<items><item><ID>1</ID><NAME>a</NAME></item><item><ID>2</ID><NAME>b</NAME></item></items>")
        Try
            Dim sMess As String = ConnectFile(6, sXml)
            Assert.True(ConnectionStatus = 1, sMess)
            ' For XML the SQL box is disabled, yet running with an empty SQL still selects every
            ' item.
            Assert.False(MyProject.Forms.frmSQLCmdMain.txtSQL.Enabled)
            Assert.Equal("2行 が選択されました。", RunSql(""))
            Assert.Equal({"1|a", "2|b"}, RowsText(ResultDataSet.Tables(0)))
        Finally
            ' The box is re-enabled in Finally so that the disabled state does not carry over to
            ' later tests.
            MyProject.Forms.frmSQLCmdMain.txtSQL.Enabled = True
            Disconnect()
        End Try
    End Sub

    ''' <summary>Excel (型4: 見出しなし, 型5: 見出しあり) の接続・SELECT と XLS 出力。</summary>
    <Fact>
    Public Sub ExcelFileConnectsAndExportsXls()
        Dim sDir As String = NewWorkDir()
        Dim sXls As String = Path.Combine(sDir, "sales.xls")
        Dim oBook As New NPOI.HSSF.UserModel.HSSFWorkbook
        Dim oSheet = oBook.CreateSheet("売上")
        For iRow As Integer = 0 To 2
            ' The first row is the header (品名, QTY), followed by 鉛筆 3 and インク 9.
            oSheet.CreateRow(iRow).CreateCell(0).SetCellValue({"品名", "鉛筆", "インク"}(iRow))
        Next
        oSheet.GetRow(0).CreateCell(1).SetCellValue("QTY")
        oSheet.GetRow(1).CreateCell(1).SetCellValue(3)
        oSheet.GetRow(2).CreateCell(1).SetCellValue(9)
        Using oStrm As New FileStream(sXls, FileMode.Create)
            oBook.Write(oStrm)
        End Using
        Try
            Dim sMess As String = ConnectFile(4, sXls)
            Assert.True(ConnectionStatus = 1, sMess)
            Assert.Equal("売上", g_SheetNm)
            ' Type 4 has no header, so the header row counts as data: 3 rows in column F1.
            Assert.Equal("3行 が選択されました。", RunSql("select F1 from @FILE"))
            Disconnect()

            sMess = ConnectFile(5, sXls)
            Assert.True(ConnectionStatus = 1, sMess)
            ' With the header, QTY is numeric and only インク 9 passes QTY > 5.
            Assert.Equal("1行 が選択されました。", RunSql("select * from @FILE where QTY > 5"))
            Assert.Equal({"インク|9"}, RowsText(ResultDataSet.Tables(0)))

            Dim fExp = MyProject.Forms.frmSQLCmdExp
            fExp.Show()
            fExp.rdoExpXls.Checked = True
            fExp.txtExpFile.Text = Path.Combine(sDir, "out.xls")
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("1件のデータを出力しました。", fExp.lblMess.Text)
            CallHandler(fExp, "cmdEnd_Click")
            Using oStrm As New FileStream(Path.Combine(sDir, "out.xls"), FileMode.Open)
                Dim oOut = New NPOI.HSSF.UserModel.HSSFWorkbook(oStrm).GetSheetAt(0)
                ' The exported header and values, the 9 included, are read back as string cells.
                Assert.Equal({"品名", "QTY", "インク", "9"}, {oOut.GetRow(0).GetCell(0).StringCellValue, oOut.GetRow(0).GetCell(1).StringCellValue,
                                                          oOut.GetRow(1).GetCell(0).StringCellValue, oOut.GetRow(1).GetCell(1).StringCellValue})
            End Using
        Finally
            Disconnect()
        End Try
    End Sub

    ''' <summary>COB / INI: 結果の項目からコピー句と schema.ini を書く。</summary>
    <Fact>
    Public Sub CopybookAndSchemaExport()
        Dim sDir As String = NewWorkDir()
        Dim sCopy As String = MakeCopybook(sDir, "000100 01  REC.", "000200     03  CODE  PIC X(4).", "000300     03  QTY   PIC 9(3).")
        Dim sDat As String = Path.Combine(sDir, "rec.dat")
        ' There are two 7-byte records and no line break.
        File.WriteAllText(sDat, "A001012B002345", SJIS)
        Try
            Dim sMess As String = ConnectFile(0, sDat, sCopy)
            Assert.True(ConnectionStatus = 1, sMess)
            RunSql("select * from @FILE")
            Dim fExp = MyProject.Forms.frmSQLCmdExp
            fExp.Show()
            fExp.rdoExpCob.Checked = True
            fExp.txtExpFile.Text = Path.Combine(sDir, "out.cob")
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("1件のデータを出力しました。", fExp.lblMess.Text)
            ' Names are padded to 32 bytes in Shift-JIS. Full-width CODE is 8 bytes plus 24
            ' spaces, and QTY is 6 bytes plus 26 spaces.
            Dim sName As String = StrConv("CODE", VbStrConv.Wide) & Space(24)
            ' The 01 level is named after the _cl data file, sequence numbers restart at 000001,
            ' and lengths are padded to three digits.
            Assert.Equal({"000001 01  rec_cl.dat.", "000002     03  " & sName & "  PIC  X(004).", "000003     03  " & StrConv("QTY", VbStrConv.Wide) & Space(26) & "  PIC  9(003)."},
                         File.ReadAllLines(Path.Combine(sDir, "out.cob"), SJIS))

            fExp.rdoExpSch.Checked = True
            CallHandler(fExp, "cmdExp_Click")
            Assert.StartsWith("1件のデータを出力しました。", fExp.lblMess.Text)
            ' The section is named after the schewk_cl.cob work file, and the OEM/False defaults
            ' come from the settings the earlier test restored.
            Assert.Equal({"[schewk_cl.cob]", "ColNameHeader=False", "Format=FixedLength", "FixedFormat=RaggedEdge", "CharacterSet=OEM", "MaxScanRows=0",
                          "Col1=" & StrConv("CODE", VbStrConv.Wide) & " Char Width 4", "Col2=" & StrConv("QTY", VbStrConv.Wide) & " Integer Width 3"},
                         File.ReadAllLines(Path.Combine(sDir, "out.ini"), SJIS))
            ' The schewk.cob work file must be gone once the export is done.
            Assert.False(File.Exists(Path.Combine(sDir, "schewk.cob")))
            CallHandler(fExp, "cmdEnd_Click")
        Finally
            Disconnect()
        End Try
    End Sub

End Class
