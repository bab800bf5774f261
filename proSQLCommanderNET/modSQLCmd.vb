' Keeps the shared state and helpers of a SQL query tool: globals describing the current ODBC or
' data-file connection, the shared helper-class instances, and routines that read and rewrite the
' connection-list and copybook-list text files. Main runs PrcInit, shows the main form modally,
' then runs PrcExit, so the helper instances exist only between those two calls. OpenConnection
' fills g_clsConData from the Param* globals, and for fixed-length or paged files it first writes
' schema.ini through g_clsCreSche. CnvSQLString and CnvTableName later replace @FILE according to
' the mode that was chosen. Other routines feed the picker forms, edit SQL text and compile LINQ
' expressions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Text

'------------------------------------------------------------------------------
'   モジュール名   : modSQLCmd.vb
'   処理タイプ     : 
'   機能概略       : 共通モジュール
'   備考           : 
'
'   処理内容       : 
'
'------------------------------------------------------------------------------
'
Module modSQLCmd

    'グローバル定数定義
    '       定数内容説明    : 
    Public Const SCHE_FILE As String = "schema.ini"         'スキーマーファイル名
    ''' <summary>
    ''' Marks the connection line that GetConList picks when it is given no ODBC name. UpdConList
    ''' writes the marker only onto the lines it rewrites and strips it from every other line it
    ''' copies.
    ''' </summary>
    Public Const ParamMarker As String = "<RE>"             'パラメータ行末
    ''' <summary>
    ''' Starts the saved SQL block of the connection list. UpdSqlList writes this marker followed by
    ''' the whole editor text, so the block runs from this line to the end of the file, and
    ''' GetConList joins those lines back together with vbNewLine.
    ''' </summary>
    Public Const BAK_SQL As String = "<SQL>"                'SQL行頭
    ''' <summary>
    ''' CnvSQLComment adds or removes this prefix at the start of each line. CnvSQLString drops
    ''' lines that begin with the same two characters, written there as a literal "--".
    ''' </summary>
    Public Const SQL_COMENT As String = "--"                'SQLコメント
    ''' <summary>
    ''' Uses the standard file-dialog filter format: description|pattern pairs separated by "|",
    ''' with patterns inside one pair separated by ";". The first pair is the default entry and the
    ''' second pair shows all files.
    ''' </summary>
    Public Const INP_FILTER As String = _
            "データファイル (*.tsv;*.txt;*.dat;*.dta;*.sam;*.csv;*.xls;*.xml;*.htm;*.html)|*.tsv;*.txt;*.dat;*.dta;*.sam;*.csv;*.xls;*.xml;*.htm;*.html|全てのファイル (*.*)|*.*"
    Public Const OUT_FILTER As String = _
            "データファイル (*.txt;*.xls;*.sql;*.ini;*.cob)|*.txt;*.xls;*.sql;*.ini;*.cob|全てのファイル (*.*)|*.*"
    Public Const CPY_FILTER As String = _
            "コピー句ファイル (*.cob;*.cbl)|*.cob;*.cbl|全てのファイル (*.*)|*.*"
    ''' <summary>
    ''' The copybook list has the line format that GetCpyList and UpdCpyList read and write: one
    ''' upper-cased "DATAFILE=COPYBOOK" line per data file.
    ''' </summary>
    Public Const CPY_LST_FILE As String = "lstSQLCommander.CPY.txt" 'コピー句リストファイル
    ''' <summary>
    ''' Connection lines have the form &lt;DSN&gt;:=&lt;user&gt;/&lt;password&gt; and may end with
    ''' &lt;RE&gt;. The &lt;SQL&gt; block comes after them.
    ''' </summary>
    Public Const CON_LST_FILE As String = "lstSQLCommander.CON.txt" 'コネクトリストファイル
                                                                    'グローバル変数定義
                                                                    '       変数内容説明: 
                                                                    '           
    Public g_iConMode As Integer            'コネクト・モード
                                            '               0:ODBCコネクト
                                            '               1:データファイルコネクト
    '           入力パラメータ
    Public ParamDriver As String            'ドライバ名
    ''' <summary>
    ''' In ODBC mode OpenConnection copies ParamDriver, ParamDsn, g_sPraUid and ParamPassword into
    ''' g_clsConData. In data-file mode it clears those settings and uses ParamFileType,
    ''' ParamFileName and ParamCopybookFile instead.
    ''' </summary>
    Public ParamDsn As String               'データソース名
    Public g_sPraUid As String              'ユーザーＩＤ
    Public ParamPassword As String          'パスワード
    ''' <summary>
    ''' Accepts 0 to 8 and is turned into a connection mode in OpenConnection. Values 0 and 1 also
    ''' cause schema.ini to be generated from the copybook first. Any other number leaves ptyConMode
    ''' at whatever g_clsConData.Clear set.
    ''' </summary>
    Public ParamFileType As Integer         'ファイル種類
    Public ParamFileName As String          'データファイル名
    Public ParamCopybookFile As String      'コピー句ファイル名
    Public ParamSchemaFile As String        'スキーマーファイル名
    '           使用クラス
    Public g_clsCmnFile As clsCmnFile.clsCmnFile        '汎用ファイルアクセス・クラス
    Public g_clsGetCopy As clsGetCopy.clsGetCopy        'コピー句項目情報作成クラス
    Public g_clsCreSche As clsCreSche.clsCreSche        'スキーマーファイル作成クラス
    ''' <summary>
    ''' Holds the active connection settings, the SQL and the field information. OpenConnection
    ''' configures it, ConOff reads its ptyConMode and ptyDatFile, and CnvTableName and GetRecSize
    ''' depend on its current state.
    ''' </summary>
    Public g_clsConData As clsConData.clsConData        'SQLデータ取得クラス
    Public g_clsExpData As clsExpData.clsExpData        'SQLデータ出力クラス
    Public g_clsLnqData As LinqData                     'Linq条件作成クラス

    Public ConnectionStatus As Int16 = 0                'データベースの接続ステータス

    ''' <summary>
    ''' g_sTmp is a shared scratch line buffer. GetConList, UpdConList, UpdSqlList, GetCpyList,
    ''' UpdCpyList and GetTitleName all overwrite it one line at a time, so its value means nothing
    ''' once any of them has returned.
    ''' </summary>
    Public g_iCmdMode As Int16              'スクリプト処理モード
    Public g_sCmd As String                 'スクリプトコマンド項目
    Public g_sTmp As String                 'テンポラリー項目
    '       リード関係項目
    Public g_FldMax As Int16                'データ項目数
    Public g_RecMax As Integer              '全件数
    Public g_RecSze As Int16                'レングス

    '           shema.ini関係パラメータ
    Public g_SheetNm As String = ""         'ローカルが参照するシート名
    Public g_sFilter As String = ""         '追加 Filter　条件文（Where句)
    Public g_sSorter As String = ""         '追加 Sort　条件文（Order by句)
    Public ResultDataSet As DataSet         '抽出結果
    Public LinqRows As EnumerableRowCollection(Of DataRow) '更新用Linq結果
    Public UseLinqSql As Boolean = False    'True:Linq条件　False:SQL条件
    Public CellField As String = ""         'セル：フィールド　値
    Public CellData As String = ""          'セル：データ　　　値
    Public CellType As String = ""          'セル：型　　　　　値

    ''' <summary>
    ''' g_oTxtBox holds the text box most recently passed to PutTblTblList or PutTblFldList, so the
    ''' target stays available after those calls return.
    ''' </summary>
    Public g_sTblName As String = ""        'テーブル名
    Public g_oTxtBox As TextBox             'テキストボックス

    ''' <summary>
    ''' These are ODBC driver-manager API declarations. Because the Declare statements name no
    ''' character set, String arguments are marshaled as ANSI.
    ''' </summary>
    Public Declare Function SQLAllocEnv Lib "odbc32.dll" _
                (ByRef phEnv As IntPtr) As Short

    Public Declare Function SQLFreeEnv Lib "odbc32.dll" _
                (ByVal hEnv As IntPtr) As Short

    ''' <summary>
    ''' The caller supplies preallocated string buffers with their capacities in cbDSNMax and
    ''' cbDescriptionMax. The API reports the actual lengths through pcbDSN and pcbDescription, so
    ''' the returned text is the buffer cut to that length.
    ''' </summary>
    Public Declare Function SQLDataSources Lib "odbc32.dll" _
                (ByVal hEnv As IntPtr, ByVal fDirection As Short, _
                ByVal szDSN As String, ByVal cbDSNMax As Short, _
                ByRef pcbDSN As Short, _
                ByVal szDescription As String, _
                ByVal cbDescriptionMax As Short, _
                ByRef pcbDescription As Short) As Short

    Public Declare Function SQLDataSourcesA Lib "odbc32.dll" _
                (ByVal hEnv As IntPtr, ByVal fDirection As Short, _
                ByVal szDSN As String, ByVal cbDSNMax As Short, _
                ByRef pcbDSN As Short, _
                ByVal szDescription As String, _
                ByVal cbDescriptionMax As Short, _
                ByRef pcbDescription As Short) As Short

    ''' <summary>
    ''' These are the ODBC direction codes. The first SQLDataSources call uses SQL_FETCH_FIRST, and
    ''' each later call uses SQL_FETCH_NEXT to step through the data sources.
    ''' </summary>
    Public Const SQL_FETCH_FIRST As Short = 2
    Public Const SQL_FETCH_NEXT As Short = 1

    ''' <summary>
    ''' Both SQL_SUCCESS and SQL_SUCCESS_WITH_INFO mean an entry was returned. SQL_NO_DATA_FOUND
    ''' (100) ends the enumeration.
    ''' </summary>
    Public Const SQL_SUCCESS As Short = 0
    Public Const SQL_SUCCESS_WITH_INFO As Short = 1
    Public Const SQL_NO_DATA_FOUND As Short = 100

    'SQLが接続で決まり、SQL入力欄を使わないコネクト・モード
    Public Enum DBconMode
        ''' <summary>
        ''' These values equal the ptyConMode values that OpenConnection sets for ParamFileType 6
        ''' and 7. Those two modes also get a "&lt;固定&gt;"-prefixed probe SQL instead of one built
        ''' from the editor.
        ''' </summary>
        ChkCHR = 140            'SQL指定
        ChkCHRComp = 141        'SQLFile指定
    End Enum

    Public Const LST_ITEM_SIZE As Short = 50        'リスト１項目のデフォルト長さ

    ''' <summary>
    ''' GetTitleName upper-cases every line before searching, so these tags must stay in upper case
    ''' or they will never match.
    ''' </summary>
    Public Const HTM_TITLE_ST As String = "<TITLE>"
    Public Const HTM_TITLE_ED As String = "</TITLE>"

    Public Const ADD_TITLE_PRA As String = "(追加モード)"
    Public Const CrlfSuffix As String = "_crlf"             '改行挿入時のテンポラリーファイル名
    ''' <summary>
    ''' UpdConList, UpdSqlList and UpdCpyList copy the list file to its path plus this suffix, for
    ''' example "lstSQLCommander.CON.txt_tmp". They read from that copy, rewrite the original from
    ''' scratch and then delete the copy.
    ''' </summary>
    Public Const UPD_LIST_FLE As String = "_tmp"            '一覧リスト更新時のテンポラリーファイル名

    ''' <summary>
    ''' PrcInit must run first because every routine here dereferences the helper instances it
    ''' creates. PrcExit runs after the modal main form closes, so it still reads the final editor
    ''' text when saving the SQL.
    ''' </summary>
    Sub Main()
        Call PrcInit()
        frmSQLCmdMain.ShowDialog()
        Call PrcExit()
    End Sub

    '------------------------------------------------------------------------------
    '   関数名       : PrcInit
    '   処理名       : 初期処理
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function PrcInit() As Boolean
        '   表題の変更
        frmSQLCmdMain.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString
        ' Both forms get the same caption, product name plus version. Touching the default form
        ' instances here creates them before Main shows the main form.
        frmSQLCmdCon.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString

        '   グローバルクラス・インスタンス
        g_clsCmnFile = New clsCmnFile.clsCmnFile    '汎用ファイルアクセス・クラス
        ' All six helper instances are created here and released in PrcExit. No routine in this
        ' module checks them for Nothing, so none of these routines may be called outside that
        ' window.
        g_clsGetCopy = New clsGetCopy.clsGetCopy    'コピー句項目情報作成クラス
        g_clsCreSche = New clsCreSche.clsCreSche    'スキーマーファイル作成クラス
        g_clsConData = New clsConData.clsConData    'データ取得クラス
        g_clsExpData = New clsExpData.clsExpData    'データ出力クラス
        g_clsLnqData = New LinqData                 'Linq条件作成クラス

        '       起動パラメータに寄るコンソールスキップ
        Dim sComp As String = VB.Trim(VB.Command).Replace("""", "")   'コマンドライン (空白を含むパスの引用符は外す)
        ' The whole trimmed command line, without quotes, is taken as one path. It fills the
        ' connect form only when Dir finds the file.
        If sComp <> "" And Dir(sComp) <> "" Then
            ' For example, the command line "C:\d\a b.csv" arrives without quotes as C:\d\a b.csv
            ' and fills txtFile only if Dir finds it. An empty or unmatched command line leaves
            ' the connect form untouched.
            frmSQLCmdCon.txtFile.Text = sComp
        End If
        '   mainより呼ばれる場合にプロジェクト・プロパティーでスタップオブジェクトを
        '   frmSQLCmdConに指定します。

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : PrcExit
    '   処理名       : 終了処理
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function PrcExit() As Boolean
        '   SQLコマンド表示の更新
        Call UpdSqlList(My.Application.Info.DirectoryPath & "\" & CON_LST_FILE)

        'DBのクローズ
        Call ConOff()

        ' The order matters. The SQL is saved while the main form's text is still readable, ConOff
        ' then removes the schema.ini beside the data file and the "_cl" copy, and this step
        ' removes the schema.ini that OpenConnection wrote into the application folder.
        If g_clsCmnFile.ChkFNFile(My.Application.Info.DirectoryPath & "\" & SCHE_FILE) Then
            Kill(My.Application.Info.DirectoryPath & "\" & SCHE_FILE)
        End If

        'グローバルクラス・インスタンス
        g_clsCmnFile = Nothing
        g_clsGetCopy = Nothing
        g_clsCreSche = Nothing
        g_clsConData = Nothing
        g_clsExpData = Nothing
        g_clsLnqData = Nothing

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : OpenConnection
    '   処理名       : コネクト
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function OpenConnection(Optional ByVal h_EditSQL As String = "") As Boolean
        ' Returns True when the chosen connection works. Each checked failure writes a message to
        ' frmSQLCmdCon.lblMess and returns Nothing, which a Boolean function returns as False. Any
        ' runtime error jumps to L2 and returns False without a message. If h_EditSQL is empty, a
        ' probe query is built instead.
        Dim bRet As Boolean                     '処理結果

        On Error GoTo L2
        g_clsConData.ptyFldInfo = True          '項目情報の所得

        ' Only g_iConMode values 0 and 1 are handled. Any other value skips both branches and
        ' reaches Return True without configuring anything.
        Select Case g_iConMode
            Case 0      'ODBCコネクト
                g_clsConData.Clear()                            'クリア
                g_clsConData.ptyConMode = 210                   'コネクト・モード
                g_clsConData.ptyConHost = ""
                g_clsConData.ptyConDsnm = ParamDsn              'データソース名
                g_clsConData.ptyDatFile = ""
                g_clsConData.ptySchFile = ""
                g_clsConData.ptyConDriv = ParamDriver           'ドライバ名
                g_clsConData.ptyConUser = g_sPraUid             'ユーザーＩＤ
                g_clsConData.ptyConPass = ParamPassword         'パスワード
                g_clsConData.ptySqlCommand = h_EditSQL          '処理SQL
                ' An empty SQL is replaced with a placeholder SELECT before the property check, so
                ' the ODBC branch never passes an empty command to ChkAllPropaty or ChkOdbcCon.
                If g_clsConData.ptySqlCommand = "" Then
                    g_clsConData.ptySqlCommand = "SELECT * FROM (仮)"
                End If

                ' The properties are validated before ChkOdbcCon tries the real connection. Each
                ' failure message appends g_clsConData.ptyErrMess after " /" so the reason is
                ' visible on the connect form.
                bRet = g_clsConData.ChkAllPropaty()             'プロパティーチェック
                If bRet = False Then
                    frmSQLCmdCon.lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Return Nothing
                End If

                bRet = g_clsConData.ChkOdbcCon                  'ODBCコネクト

                If bRet = False Then
                    frmSQLCmdCon.lblMess.Text = "データ接続に失敗しました。 /" & g_clsConData.ptyErrMess
                    Return Nothing
                End If

            Case 1      'データファイルコネクト
                '   スキーマーファイルの作成
                g_clsCreSche.Clear()
                ' A schema is generated only for ParamFileType 0 (mode 110) and 1 (mode 111). It
                ' is built from the copybook and written as schema.ini in the application folder
                ' with schema row "0". A property or creation failure stops the connection.
                If ParamFileType <= 1 Then       'ファイル種別
                    '       固定長・ページング
                    If ParamFileType = 0 Then           '固定長
                        g_clsCreSche.ptyConMode = 110
                    End If
                    If ParamFileType = 1 Then           'ページング
                        g_clsCreSche.ptyConMode = 111
                    End If
                    g_clsCreSche.ptyCpyFile = ParamCopybookFile     'コピー句ファイル名
                    g_clsCreSche.ptyDatFile = ParamFileName         'データファイル名
                    g_clsCreSche.ptySchRow = "0"                    'スキーマファイル・ロウ
                    g_clsCreSche.ptySchFile = My.Application.Info.DirectoryPath & "\" & SCHE_FILE

                    bRet = g_clsCreSche.ChkAllPropaty()             'プロパティーチェック
                    If bRet = False Then
                        frmSQLCmdCon.lblMess.Text = "スキーマ設定に失敗しました。 /" & g_clsCreSche.ptyErrMess
                        Return Nothing
                    End If

                    bRet = g_clsCreSche.CreScheFile()               'ファイル作成
                    g_clsCreSche.Clear()
                    If bRet = False Then
                        frmSQLCmdCon.lblMess.Text = "スキーマ作成に失敗しました。 /" & g_clsCreSche.ptyErrMess
                        Return Nothing
                    End If
                End If

                'データベースの接続
                'データファイル接続
                g_clsConData.Clear()                            'クリア
                ' Every data-file mode points ptySchFile at the application-folder schema.ini. For
                ' CSV, XML and the other modes this is whatever file is already there, because
                ' this routine generates it only for types 0 and 1.
                g_clsConData.ptyDatFile = ParamFileName         'データファイル名
                g_clsConData.ptySchFile = My.Application.Info.DirectoryPath & "\" & SCHE_FILE

                '       コネクト・モード
                Select Case ParamFileType
                    ' GetSelectIndex uses the same numbering. For example, a ".csv" file gives
                    ' index 2, which this Select maps to mode 120, and ".htm" gives 8, which maps
                    ' to 171.
                    Case 0      '１＝固定長
                        g_clsConData.ptyConMode = 110           '単純I/O、Offset＋Len
                        '               添字CL付きファイル（一時ファイル）
                    Case 1      '２＝ページング
                        g_clsConData.ptyConMode = 111           '単純I/O、LF改行,先頭桁,最終桁付き
                    Case 2      '３＝CSV
                        g_clsConData.ptyConMode = 120           'CSV
                    Case 3      '４＝TSV
                        g_clsConData.ptyConMode = 121           'TSV
                    Case 4      '５＝Excel
                        g_clsConData.ptyConMode = 130
                    Case 5      '６＝Excel-2003
                        g_clsConData.ptyConMode = 131
                    Case 6      '７＝XML
                        g_clsConData.ptyConMode = 140
                    Case 7      '８＝XML
                        g_clsConData.ptyConMode = 141
                    Case 8      '９＝HTML
                        g_clsConData.ptyConMode = 171
                End Select

                g_clsConData.ptyConHost = ""                    'コネクト先アドレス
                g_clsConData.ptyConDsnm = ""                    'データソース名
                g_clsConData.ptyConDriv = ""                    'ドライバ名
                g_clsConData.ptyConUser = ""                    'ユーザーＩＤ
                g_clsConData.ptyConPass = ""                    'パスワード
                g_clsConData.ptySqlCommand = h_EditSQL          '処理SQL
                ' With no editor SQL, a probe query is built for the mode. Most modes read just
                ' one row with TOP 1, so GetDataSet below only proves the source is readable.
                If g_clsConData.ptySqlCommand = "" Then

                    Select Case g_clsConData.ptyConMode
                        Case 110            '単純I/O、Offset＋Len
                            g_SheetNm = ""
                            'レコードサイズ算出
                            g_clsConData.ptyRecSize = g_clsCreSche.ptyRecSize
                            ' Mode 110 queries the "_cl" variant of the data file name produced by
                            ' CnvFileName, not the data file itself. ConOff deletes that variant,
                            ' and the record size is copied from g_clsCreSche before the query is
                            ' set.
                            g_clsConData.ptySqlCommand = "SELECT TOP 1 * FROM " & g_clsCmnFile.CnvFNFileName(g_clsConData.CnvFileName(ParamFileName, "_cl"), False)

                        Case 111, 120, 121  '単純I/O、LF,SP改行,先頭桁,最終桁付き or ACCESS CSV or TSV
                            g_SheetNm = ""
                            g_clsConData.ptySqlCommand = "SELECT TOP 1 * FROM " & g_clsCmnFile.CnvFNFileName(ParamFileName, False)

                        Case 130, 131
                            ' The sheet name is read by opening the workbook. A first sheet named
                            ' "Data" gives the probe "SELECT TOP 1 * FROM [Data$]", and
                            ' CnvTableName later uses the same bracketed form.
                            g_SheetNm = GetSheetName(g_clsCmnFile.CnvFNFullPathName(ParamFileName, False))
                            g_clsConData.ptySqlCommand = "SELECT TOP 1 * FROM " & "[" & g_SheetNm & "$]"

                        Case 140, 141       'JET
                            ' Modes 140 and 141 get a "<固定>" prefix and no TOP 1. g_SheetNm is
                            ' left as it was before this call.
                            g_clsConData.ptySqlCommand = "<固定>SELECT * FROM " & g_clsCmnFile.CnvFNFileName(ParamFileName, False)

                        Case 171
                            ' GetTitleName returns the title upper-cased. A page containing
                            ' "<title>Sales</title>" therefore gives "SELECT TOP 1 * FROM
                            ' [SALES]".
                            g_SheetNm = GetTitleName(g_clsCmnFile.CnvFNFullPathName(ParamFileName, False))
                            g_clsConData.ptySqlCommand = "SELECT TOP 1 * FROM " & "[" & g_SheetNm & "]"

                    End Select
                End If

                ' The data-file failure messages add the SQL on a new line, so a wrong generated
                ' table name is visible next to the error.
                bRet = g_clsConData.ChkAllPropaty()             'プロパティーチェック
                If bRet = False Then
                    frmSQLCmdCon.lblMess.Text = "コネクト設定に失敗しました。 /" & _
                            g_clsConData.ptyErrMess & _
                            vbNewLine & g_clsConData.ptySqlCommand
                    Return Nothing
                End If

                'データをとれるか調べる
                bRet = g_clsConData.GetDataSet(True)             'データの読み込み

                ' GetDataSet(True) actually reads through the configured source, so a schema, file
                ' or sheet that cannot be read fails here rather than later in the main form.
                If bRet = False Then
                    frmSQLCmdCon.lblMess.Text = "データ接続に失敗しました。 /" & _
                            g_clsConData.ptyErrMess & vbNewLine & _
                            g_clsConData.ptySqlCommand
                    Return Nothing
                End If

        End Select

        ' This line is reached only after every check in the selected branch passed, or when
        ' g_iConMode was neither 0 nor 1.
        Return True

' This is the target of On Error GoTo L2. Any exception above returns False and leaves lblMess as
' it was.
L2:
        Return Nothing

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : ConOff
    '   処理名       : コネクト解除
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function ConOff() As Boolean
        ' On Error Resume Next lets each deletion fail quietly, for example when ParamFileName is
        ' empty or the file is already gone. Note that the schema.ini removed here is the one in
        ' the data file's folder. The function never assigns its result, so it returns False.
        Dim bRet As Boolean                     '処理結果

        On Error Resume Next
        'スキーマー・ファイル削除
        g_clsCmnFile.PrcFCDelete(g_clsCmnFile.CnvFNFolderName(ParamFileName, False) & "\" & SCHE_FILE)

        If g_clsConData.ptyConMode = 110 Then
            g_clsCmnFile.PrcFCDelete(g_clsConData.CnvFileName(g_clsConData.ptyDatFile, "_cl"))         '一時ファイル削除
        End If

        On Error GoTo 0

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : CnvTableName
    '   処理名       : テーブル名変換
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function CnvTableName(ByVal h_sSQL As String, Optional ByVal h_sFileName As String = "") As String
        ' Replaces every "@FILE" token, case-sensitively under the default binary compare, with
        ' the table name the current ptyConMode needs. For example, mode 130 with sheet "Data"
        ' turns "SELECT * FROM @FILE" into "SELECT * FROM [Data$]". ODBC and unknown modes return
        ' the SQL unchanged.
        Dim w_sRtn As String = ""      'テーブル名
        If h_sFileName = "" Then
            h_sFileName = ParamFileName     'デフォルトは、入力データファイル
        End If

        Select Case g_clsConData.ptyConMode
            Case 110        '単純I/O、Offset＋Len
                ' Mode 110 always uses the "_cl" variant of ParamFileName, the same name
                ' OpenConnection probed, and ignores h_sFileName.
                w_sRtn = Replace(h_sSQL, "@FILE", g_clsCmnFile.CnvFNFileName(g_clsConData.CnvFileName(ParamFileName, "_cl"), False))

            Case 111, 120, 121, 140, 141     '単純I/O、LF,SP改行,先頭桁,最終桁付き・CSV・XML

                w_sRtn = Replace(h_sSQL, "@FILE", g_clsCmnFile.CnvFNFileName(h_sFileName, False))

            Case 130, 131
                w_sRtn = Replace(h_sSQL, "@FILE", "[" & g_SheetNm & "$]")  'shema.iniに定義されたテーブル名

            Case 171        'HTML
                w_sRtn = Replace(h_sSQL, "@FILE", "[" & g_SheetNm & "]")  'shema.iniに定義されたテーブル名
            Case Else       'ACCESS+VB
                w_sRtn = h_sSQL
        End Select

        Return w_sRtn

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : GetTblName
    '   処理名       : テーブル名の切り出し
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetTblName(ByVal h_sSQL As String) As String

        ' Returns the first space-separated word after the first "FROM ". For example, "select a
        ' from  Orders o" gives "Orders". Only spaces separate words, so a name followed by a tab
        ' or line break keeps that text attached; CnvSQLString output, which joins lines with
        ' spaces, avoids this.
        Dim w_Fm As Integer     '添字
        Dim w_temp As String    '
        Dim w_att() As String   '属性情報

        ' The search is case-insensitive, but the name keeps its original casing. "FROM" must be
        ' followed by a space, because a line break after it is not recognised. Without it the
        ' name is "[TABLE]".
        If InStr(h_sSQL.ToUpper, "FROM ") = 0 Then Return "[TABLE]"
        w_temp = Mid(h_sSQL, InStr(h_sSQL.ToUpper, "FROM ") + 5).Trim   'SQL文からテーブル名以降の文字列切り出し
        w_att = Split(w_temp, " ")

        ' After the Trim above the first element is normally non-blank. For "SELECT * FROM " the
        ' remainder is "", Split gives one empty element, the loop ends with w_Fm = 2, and the
        ' result is "[TABLE]".
        For w_Fm = 1 To w_att.Count
            '       ブランク以外の文字を見つける
            If w_att(w_Fm - 1).Trim <> "" Then
                Exit For
            End If
        Next

        'テーブル名の設定
        If w_Fm <= w_att.Count Then
            w_temp = w_att(w_Fm - 1).Trim
        Else
            w_temp = "[TABLE]"
        End If

        Return w_temp

    End Function
    '------------------------------------------------------------------------------
    '   関数名       : GetRecSize
    '   処理名       : レコードサイズの算出
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetRecSize(Optional ByVal h_iColIndex As Integer = 0) As Integer
        ' Sums g_iFldSizN over the fields numbered 1 through h_iColIndex, since the field array is
        ' used from index 1. With sizes 5, 10 and 3, index 2 gives 15, which is the zero-based
        ' offset where field 3 starts. Index 0 returns 0.
        Dim iFmx As Integer
        Dim iRecSize As Integer = 0

        If h_iColIndex <> 0 Then
            For iFmx = 1 To h_iColIndex
                iRecSize = iRecSize + g_clsConData.g_fldInfo(iFmx).g_iFldSizN
            Next
        End If

        Return iRecSize

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : GetConList
    '   処理名       : ODBCコネクトリストの取得
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetConList(ByVal h_sLstFile As String, Optional h_sODBCName As String = "") As Boolean
        ' Reads the connection list. It returns True when the file is missing or a connection line
        ' was found. When no line matched, or on any error, control falls through to L0 and the
        ' result stays False. Any SQL block found goes to the main editor either way.
        Dim fm_fle As Int16         '出力ファイルハンドル
        Dim w_dbName As String = ""     'データベース名
        Dim w_user  As String = ""      'ユーザー名
        Dim w_pass  As String = ""      'パスワード
        Dim w_sqlCom As String = ""     'データベース名
        Dim bRtn As Boolean             '処理結果


        On Error GoTo L0            '初期失敗時は、エラーとする

        If g_clsCmnFile.ChkFNFile(h_sLstFile) = False Then
            Return True
        End If

        fm_fle = FreeFile()         '入力ファイルを開く
        FileOpen(fm_fle, h_sLstFile, OpenMode.Input)
        Do While EOF(fm_fle) = False
            System.Windows.Forms.Application.DoEvents()
            g_sTmp = LineInput(fm_fle)      'レコードの取得
            '       SQLコマンドは>=<SQL>で始まる行
            If StrConv(g_sTmp, vbUpperCase) Like "*<SQL>*" Then
                w_sqlCom = w_sqlCom & Replace(g_sTmp, BAK_SQL, "")
            ElseIf w_sqlCom <> "" Then      '＞＝<SQL>が2行以上ある時は、改行を挿入する
                w_sqlCom = w_sqlCom & vbNewLine & g_sTmp
            End If

            ' Connection lines are parsed only before the SQL block starts and only until one line
            ' has matched, so the first matching line wins.
            If w_sqlCom = "" And w_dbName = "" Then
                '   ODBC名称の変更
                If h_sODBCName = "" Then
                    ' With no ODBC name, the line carrying <RE> is chosen. With a name, the line
                    ' containing "<NAME>" in any case is chosen, whether or not it carries the
                    ' marker.
                    If StrConv(g_sTmp, vbUpperCase) Like "*<RE>*" Then
                        g_sTmp = Replace(g_sTmp, ParamMarker, "")           'バックアップの消去
                        ' Example: "<DB1:drv>:=<scott>/<pw><RE>" loses <RE>. The name is the text
                        ' before ":=", "<DB1:drv>". The password is the text after the first "/",
                        ' "<pw>". The user is the text after ":=" with "/<pw>" removed, "<scott>".
                        w_dbName = Mid(g_sTmp, 1, InStr(g_sTmp, ":=") - 1)  'データベース名の抽出
                        w_pass = Mid(g_sTmp, InStr(g_sTmp, "/") + 1)         'パスワードの抽出
                        w_user = Replace(Mid(g_sTmp, InStr(g_sTmp, ":=") + 2), "/" & w_pass, "")   'ユーザー名の抽出
                    End If
                ElseIf StrConv(g_sTmp, vbUpperCase) Like "*<" & StrConv(h_sODBCName, vbUpperCase) & ">*" Then
                    g_sTmp = Replace(g_sTmp, ParamMarker, "")           'バックアップの消去
                    w_dbName = Mid(g_sTmp, 1, InStr(g_sTmp, ":=") - 1)  'データベース名の抽出
                    w_pass = Mid(g_sTmp, InStr(g_sTmp, "/") + 1)         'パスワードの抽出
                    w_user = Replace(Mid(g_sTmp, InStr(g_sTmp, ":=") + 2), "/" & w_pass, "")   'ユーザー名の抽出
                End If
            End If

        Loop

        FileClose(fm_fle)           '入力ファイルのクローズ

        ' The caret is put at the start of the loaded SQL, so the editor opens scrolled to the
        ' top.
        If w_sqlCom <> "" Then
            frmSQLCmdMain.txtSQL.Text = w_sqlCom            'SQLコマンドの設定

            frmSQLCmdMain.txtSQL.SelectionStart = 0
            frmSQLCmdMain.txtSQL.SelectionLength = 0
        End If

        ' The user and password are filled in only when SetCmbDb found the name among the combo
        ' items. The function still returns True when it did not.
        If w_dbName <> "" Then
            bRtn = SetCmbDb(w_dbName)                       'DB名の設定

            If bRtn Then
                frmSQLCmdCon.txtUser.Text = Replace(Replace(w_user, "<", ""), ">", "")  'ユーザー名の設定
                frmSQLCmdCon.txtPass.Text = Replace(Replace(w_pass, "<", ""), ">", "")  'パスワードの設定
            End If

            Return True

        End If

' This is reached after an error or when no connection line matched. The result was never assigned
' on these paths, so the caller gets False.
L0:
    End Function

    '------------------------------------------------------------------------------
    '   関数名       : UpdConList
    '   処理名       : ODBCコネクトリストの更新
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function UpdConList(ByVal h_sLstFile As String, Optional h_sODBCName As String = "") As Boolean
        ' Rewrites the connection list with the current combo, user and password values. These are
        ' read only when h_sODBCName is not empty; otherwise all three stay empty and the line
        ' searched for contains "<>".
        Dim fm_fle As Int16         '入力ファイルハンドル
        Dim to_fle As Int16         '出力ファイルハンドル

        On Error GoTo L0            '初期失敗時は、エラーとする

        '       一覧リストの更新
        Dim w_dbName As String = ""     'コマンドライン
        Dim w_user As String = ""       'ユーザー名
        Dim w_pass As String = ""       'パスワード
        If h_sODBCName <> "" Then
            w_dbName = frmSQLCmdCon.cmbDb.Text
            w_user = frmSQLCmdCon.txtUser.Text            'ユーザー名
            w_pass = frmSQLCmdCon.txtPass.Text             'パスワード
        End If

        '   一覧リストの更新

        Dim w_comm As String = ""

        If g_clsCmnFile.ChkFNFile(h_sLstFile) Then
            ' Example: "lstSQLCommander.CON.txt" is copied to "lstSQLCommander.CON.txt_tmp". The
            ' copy is read, the original is overwritten line by line, and the copy is deleted at
            ' the end.
            g_clsCmnFile.PrcFCCopy(h_sLstFile, h_sLstFile + UPD_LIST_FLE)   'ファイル複写
            fm_fle = FreeFile()                      '入力ファイルを開く
            FileOpen(fm_fle, h_sLstFile + UPD_LIST_FLE, OpenMode.Input)
            to_fle = FreeFile()                      '出力ファイルを開く
            FileOpen(to_fle, h_sLstFile, OpenMode.Output)

            Do While EOF(fm_fle) = False
                System.Windows.Forms.Application.DoEvents()
                g_sTmp = LineInput(fm_fle)      'レコードの取得

                ' Each line containing "<name>", in any case, is replaced by a fresh
                ' "<DB1:drv>:=<scott>/<pw><RE>"-style line. Every other line only loses its <RE>,
                ' so only rewritten lines stay marked.
                If StrConv(g_sTmp, vbUpperCase) Like "*<" & StrConv(w_dbName, vbUpperCase) & ">*" Then
                    w_comm = "<" & w_dbName & ">:=<" & w_user & ">/<" & w_pass & ">" 'コマンドパラメータ設定
                    g_sTmp = w_comm & ParamMarker
                Else
                    g_sTmp = Replace(g_sTmp, ParamMarker, "")           'バックアップの消去
                End If

                ' Copying stops before the first line containing <SQL>, so the saved SQL block is
                ' not carried over. UpdSqlList, called from PrcExit, writes it again from the
                ' editor.
                If StrConv(g_sTmp, vbUpperCase) Like "*<SQL>*" Then
                    Exit Do
                End If

                PrintLine(to_fle, g_sTmp)                       'レコードの書き出し

            Loop

            ' If no existing line matched, the new marked connection line is appended after the
            ' copied lines.
            If w_comm = "" Then
                w_comm = "<" & w_dbName & ">:=<" & w_user & ">/<" & w_pass & ">" 'コマンドパラメータ設定
                w_comm = w_comm & ParamMarker
                PrintLine(to_fle, w_comm)
            End If

            FileClose(fm_fle)               '入力ファイルのクローズ
            FileClose(to_fle)               '出力ファイルのクローズ

            g_clsCmnFile.PrcFCDelete(h_sLstFile + UPD_LIST_FLE)   'ファイルの消去

        Else
            ' When no list exists yet, the new file holds just this one marked connection line.
            to_fle = FreeFile()             '出力ファイルを開く
            FileOpen(to_fle, h_sLstFile, OpenMode.Output)

            w_comm = "<" & w_dbName & ">:=<" & w_user & ">/<" & w_pass & ">" & ParamMarker 'コマンドパラメータ設定
            PrintLine(to_fle, w_comm)

            FileClose(to_fle)               '出力ファイルのクローズ

        End If

        Return True

L0:

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : UpdSqlList
    '   処理名       : ODBCコネクトリストの更新
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function UpdSqlList(ByVal h_sLstFile As String) As Boolean
        ' Copies lines up to the first "<SQL>" line and replaces that line and everything after it
        ' with "<SQL>" plus the current editor text. If there is no such line, the block is
        ' appended. A missing file is left uncreated. There is no error handler, so exceptions
        ' reach the caller.
        Dim fm_fle As Int16         '入力ファイルハンドル
        Dim to_fle As Int16         '出力ファイルハンドル

        '       一覧リストの更新
        Dim w_sqlCom As String = ""     'コマンドライン

        If g_clsCmnFile.ChkFNFile(h_sLstFile) = False Then Exit Function

        g_clsCmnFile.PrcFCCopy(h_sLstFile, h_sLstFile + UPD_LIST_FLE)   'ファイル複写
        fm_fle = FreeFile()                      '入力ファイルを開く
        FileOpen(fm_fle, h_sLstFile + UPD_LIST_FLE, OpenMode.Input)

        to_fle = FreeFile()                      '出力ファイルを開く
        FileOpen(to_fle, h_sLstFile, OpenMode.Output)

        Do While EOF(fm_fle) = False
            System.Windows.Forms.Application.DoEvents()
            g_sTmp = LineInput(fm_fle)      'レコードの取得

            If StrConv(g_sTmp, vbUpperCase) Like "*<SQL>*" Then
                ' The editor text keeps its own line breaks, so "SELECT *" + vbNewLine + "FROM T"
                ' is written as the lines "<SQL>SELECT *" and "FROM T", which GetConList joins
                ' back.
                w_sqlCom = BAK_SQL & frmSQLCmdMain.txtSQL.Text
                PrintLine(to_fle, w_sqlCom)
                Exit Do
            End If

            PrintLine(to_fle, g_sTmp)                   'レコードの書き出し

        Loop

        If w_sqlCom = "" Then
            w_sqlCom = BAK_SQL & frmSQLCmdMain.txtSQL.Text
            PrintLine(to_fle, w_sqlCom)
        End If

        FileClose(fm_fle)               '入力ファイルのクローズ
        FileClose(to_fle)               '出力ファイルのクローズ

        g_clsCmnFile.PrcFCDelete(h_sLstFile + UPD_LIST_FLE)   'ファイルの消去

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : SetCmbDb
    '   処理名       : DB名の設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Private Function SetCmbDb(ByVal h_sODBC As String) As Boolean
        ' Compares the stored name, with its brackets removed and upper-cased, against each combo
        ' item's ListItemData.Value, also upper-cased. On a match it puts the item's original
        ' casing into the combo text.
        Dim i As Int16
        Dim bRet As Boolean
        Dim w_temp As String
        Dim w_temp1 As String

        For i = 0 To frmSQLCmdCon.cmbDb.Items.Count - 1
            w_temp = StrConv(h_sODBC, VB.vbUpperCase)
            ' The brackets kept around the stored name are dropped, and both sides are
            ' upper-cased. "<DB1:drv>" matches only the item "DB1:drv", not "TESTDB10:drv".
            w_temp = Replace(w_temp, "<", "")
            w_temp = Replace(w_temp, ">", "")
            w_temp1 = StrConv(CType(frmSQLCmdCon.cmbDb.Items(i), ListItemData).Value, vbUpperCase)
            If w_temp1 = w_temp Then
                frmSQLCmdCon.cmbDb.Text = CType(frmSQLCmdCon.cmbDb.Items(i), ListItemData).Value
                Exit For
            End If
        Next

        ' The loop leaves i equal to Items.Count when nothing matched. With 3 items and no match,
        ' i = 3, the test fails and the function returns False.
        If i <= frmSQLCmdCon.cmbDb.Items.Count - 1 Then
            bRet = True
        End If

        Return bRet

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : PutTblTblList
    '   処理名       : テーブル名リストの設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function PutTblTblList(ByRef h_oTxtBox As TextBox, Optional ByVal h_sDefTbl As String = "") As Boolean
        ' In ODBC mode this fills the table picker from g_clsConData.g_tblInfo and shows it
        ' modally. In data-file mode it inserts "@FILE" at the caret, a token CnvTableName later
        ' replaces. Other modes do nothing. It always returns True.
        Dim i As Integer

        ' The target box is kept in the module-level g_oTxtBox, so it stays reachable after this
        ' call returns.
        g_oTxtBox = h_oTxtBox               '出力テキストボックス名

        Select Case g_iConMode
            Case 0      'ODBCコネクト 
                frmSQLCmdTbl.lstTbl.Items.Clear()               'リストの消去
                ' Entries are read from index 1 upward, and each item carries its array index. If
                ' the array's upper bound is 0, the loop does not run and the list stays empty.
                For i = 1 To UBound(g_clsConData.g_tblInfo)     'テーブル数のループ
                    frmSQLCmdTbl.lstTbl.Items.Add(New ListItemData(g_clsConData.g_tblInfo(i).g_sTblName, i))
                Next
                frmSQLCmdTbl.lstTbl.Refresh()                   'リストの書き替え
                frmSQLCmdTbl.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString & " /テーブル選択"
                frmSQLCmdTbl.ShowDialog()
            Case 1      'データファイルコネクト（ローカル・ファイルのみ）
                Call SetInsTextBox(g_oTxtBox, "@FILE")

        End Select

        Return True

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : PutTblFldList
    '   処理名       : フィールド項目リストの設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function PutTblFldList(ByRef h_oTxtBox As TextBox, ByVal h_dDatSet As DataSet, Optional ByVal h_sLnq As String = "") As Boolean
        ' A missing DataSet makes this return False without showing the form. Otherwise the table
        ' combo and the first table's fields are loaded, and the title shows the LINQ text when
        ' one is given.
        If h_dDatSet Is Nothing Then Exit Function

        g_oTxtBox = h_oTxtBox               '出力テキストボックス名

        Call SetTblList(h_dDatSet)
        Call SetFldList(h_dDatSet)

        If h_sLnq.Length > 0 Then
            frmSQLCmdFld.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString & " /フィールド選択(LINQ[" & h_sLnq & "])"
        Else
            frmSQLCmdFld.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString & " /フィールド選択"
        End If

        frmSQLCmdFld.ShowDialog()

        Return True

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : SetTblList
    '   処理名       : テーブル名リストの設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function SetTblList(ByVal h_dDatSet As DataSet) As Boolean
        ' Items carry 1-based numbers, while DataSet.Tables is 0-based, so item i names Tables(i -
        ' 1). The combo text starts as the first table's name. An empty DataSet leaves the combo
        ' empty and its text unchanged.
        Dim i As Integer

        frmSQLCmdFld.cmbTbl.Items.Clear()         'コンボボックスの消去
        For i = 1 To h_dDatSet.Tables.Count     'テーブル数の取得
            frmSQLCmdFld.cmbTbl.Items.Add(New ListItemData(h_dDatSet.Tables(i - 1).TableName, i))
            If i = 1 Then
                frmSQLCmdFld.cmbTbl.Text = h_dDatSet.Tables(i - 1).TableName  '初期設定
            End If
        Next
        frmSQLCmdFld.cmbTbl.Refresh()            'コンボボックスの更新
        Return True

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : SetFldList
    '   処理名       : フィールド項目リストの設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function SetFldList(ByVal h_dDatSet As DataSet, Optional ByVal h_iTblCnt As Integer = 0) As Boolean
        ' h_iTblCnt is a 0-based table index, but the items carry 1-based column numbers. A table
        ' with columns ID and NAME gives ("ID", 1) and ("NAME", 2). The result is never assigned,
        ' so it returns False.
        Dim i As Integer

        frmSQLCmdFld.lstFld.Items.Clear()     'リストの消去
        For i = 1 To h_dDatSet.Tables(h_iTblCnt).Columns.Count
            frmSQLCmdFld.lstFld.Items.Add(New ListItemData(h_dDatSet.Tables(h_iTblCnt).Columns.Item(i - 1).ColumnName, i))
        Next
        frmSQLCmdFld.lstFld.Refresh()        'リストの更新
    End Function

    '------------------------------------------------------------------------------
    '   関数名       : SetInsTextBox
    '   処理名       : Update対象コマンド文字列設定
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function SetInsTextBox(ByRef h_txtBox As TextBox, ByVal h_sIns As String) As Boolean
        ' Inserts at SelectionStart and ignores any selection length. For example, with "SELECT *
        ' FROM " and the caret at 14, inserting "@FILE" gives "SELECT * FROM @FILE" and moves the
        ' caret to 19.
        Dim w_locate As Integer
        Dim w_temp As String = ""

        w_locate = h_txtBox.SelectionStart

        w_temp = w_temp & Mid(h_txtBox.Text, 1, w_locate)      '更新カーソル前
        w_temp = w_temp & h_sIns                           '更新文字列
        w_temp = w_temp & Mid(h_txtBox.Text, w_locate + 1)     '更新カーソル後
        h_txtBox.Text = w_temp
        h_txtBox.SelectionStart = w_locate + Len(h_sIns)
        Return True


    End Function
    '------------------------------------------------------------------------------
    '   関数名       : GetCpyList
    '   処理名       : コピー句リストの取得
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetCpyList(ByVal h_sLstFile As String, ByVal h_sInpFile As String, ByRef h_sCpyFile As String) As Boolean
        ' Finds the first line that starts with the upper-cased input path followed by "=", a
        ' case-sensitive Like, which matches the upper-cased lines UpdCpyList writes. h_sCpyFile
        ' is cleared only after the file is found to exist, so a missing list returns True with
        ' the caller's value untouched.
        Dim fm_fle As Int16         '入力ファイルハンドル

        On Error GoTo L0            '初期失敗時は、エラーとする

        'ファイル存在チェック
        If g_clsCmnFile.ChkFNFile(h_sLstFile) = False Then
            Return True
        End If

        '入力ファイルを開く
        h_sCpyFile = ""
        fm_fle = FreeFile()
        FileOpen(fm_fle, h_sLstFile, OpenMode.Input)
        Do While EOF(fm_fle) = False
            System.Windows.Forms.Application.DoEvents()
            g_sTmp = LineInput(fm_fle)              'レコードの取得
            If g_sTmp Like StrConv(h_sInpFile, vbUpperCase) & "=*" Then
                ' The value is the trimmed text after the first "=". "C:\DATA\A.DAT=C:\CPY\A.COB"
                ' gives "C:\CPY\A.COB". The appended space does not move the position, because the
                ' Like already guaranteed an "=".
                h_sCpyFile = Trim(Mid(g_sTmp, InStr(g_sTmp & Space(1), "=") + 1))
                Exit Do
            End If

        Loop
        FileClose(fm_fle)           '入力ファイルのクローズ
        Return True
' An error jumps here and returns False. When no line matches, h_sCpyFile stays "" and the result
' is True.
L0:
    End Function
    '------------------------------------------------------------------------------
    '   関数名       : UpdCpyList
    '   処理名       : コピー句リストの更新
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function UpdCpyList(ByVal h_sLstFile As String, ByVal h_sInpFile As String, ByVal h_sCpyFile As String) As Boolean
        ' Replaces every line that starts with "INPUT=" by the upper-cased "INPUT=COPYBOOK" and
        ' copies all other lines unchanged. If nothing matched, the pair is appended. An absent
        ' list becomes a one-line file.
        Dim fm_fle As Int16         '入力ファイルハンドル
        Dim to_fle As Int16         '出力ファイルハンドル

        On Error GoTo L0            '初期失敗時は、エラーとする

        '       一覧リストの更新
        Dim w_comm As String = ""
        If g_clsCmnFile.ChkFNFile(h_sLstFile) Then
            '           コネクトリストがある時
            FileCopy(h_sLstFile, h_sLstFile + UPD_LIST_FLE)   'ファイル複写
            fm_fle = FreeFile()                      '入力ファイルを開く
            FileOpen(fm_fle, h_sLstFile + UPD_LIST_FLE, OpenMode.Input)
            to_fle = FreeFile()                      '出力ファイルを開く
            FileOpen(to_fle, h_sLstFile, OpenMode.Output)
            Do While EOF(fm_fle) = False                    '入力ファイ終わりまで
                System.Windows.Forms.Application.DoEvents()
                g_sTmp = LineInput(fm_fle)      'レコードの取得

                If g_sTmp Like StrConv(h_sInpFile, vbUpperCase) & "=*" Then   'コマンド行
                    w_comm = h_sInpFile & "=" & h_sCpyFile 'コマンドパラメータ設定
                    w_comm = StrConv(w_comm, vbUpperCase) 'コマンドパラメータ設定
                    g_sTmp = w_comm
                End If
                PrintLine(to_fle, g_sTmp)                       'レコードの書き出し
            Loop
            If w_comm = "" Then
                w_comm = h_sInpFile & "=" & h_sCpyFile  'コマンドパラメータ設定
                w_comm = StrConv(w_comm, vbUpperCase) 'コマンドパラメータ設定
                PrintLine(to_fle, w_comm)
            End If
            FileClose(fm_fle)               '入力ファイルのクローズ
            FileClose(to_fle)               '出力ファイルのクローズ
            g_clsCmnFile.PrcFCDelete(h_sLstFile + UPD_LIST_FLE)   'ファイルの消去
        Else
            '           コネクトリストがない時
            to_fle = FreeFile()             '出力ファイルを開く
            FileOpen(to_fle, h_sLstFile, OpenMode.Output)
            w_comm = h_sInpFile & "=" & h_sCpyFile  'コマンドパラメータ設定
            w_comm = StrConv(w_comm, vbUpperCase) 'コマンドパラメータ設定
            PrintLine(to_fle, w_comm)
            FileClose(to_fle)               '出力ファイルのクローズ
        End If
        Return True

L0:

    End Function
    '------------------------------------------------------------------------------
    '   関数名       : CnvSQLString
    '   処理名       : テーブル名の置換を実行する
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function CnvSQLString(ByVal h_SQL As String) As String
        ' Drops lines that start in column 1 with "--" and joins the rest with single spaces, then
        ' resolves @FILE. "SELECT *", "-- note", "FROM @FILE" becomes "SELECT * FROM @FILE".
        ' Indented comments and trailing "--" text are kept.
        Dim w_Lin() As String       'SQLのライン分割
        Dim w_rtn As String = ""    'SQL文字列
        Dim w_Fm As Integer         '添字

        ' CR LF pairs are turned into LF before splitting, so text with either line ending splits
        ' into the same lines.
        w_Lin = Split(Replace(h_SQL, vbNewLine, vbLf), vbLf)   'LF だけの改行 (Mono の TextBox) も行の区切り

        For w_Fm = 1 To w_Lin.Length
            If w_Lin(w_Fm - 1) Like "--*" = False Then  'コメント行でないとき
                w_rtn = w_rtn & IIf(w_Fm = 1, "", " ") & w_Lin(w_Fm - 1)
            End If
        Next
        w_rtn = CnvTableName(w_rtn)

        Return w_rtn

    End Function
    '------------------------------------------------------------------------------
    '   関数名       : CnvSQLComment
    '   処理名       : コメント化／コメント解除・文字列変換
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function CnvSQLComment(ByVal h_SQL As String, Optional ByVal h_iCmtOn As Integer = 0) As String
        '       　　　　　　   　　　　h_iCmtOn     - 0:コメントの組込の動作を自動判別
        '                                               1:コメントの組込
        '                                               2:コメントの破棄
        Dim w_sRtn As String = ""           'SQL文字列
        Dim iFmx As Integer                 '添字
        h_SQL = Replace(Replace(h_SQL, vbNewLine, vbLf), vbLf, vbNewLine)   'LF だけの改行 (Mono の TextBox) も CR LF にそろえる
        '       自動判別時の動作設定
        If h_iCmtOn = 0 Then
            ' Mode 0 decides from the whole text with line breaks removed. Text whose first
            ' non-break characters are "--" is uncommented (mode 2); anything else is commented
            ' (mode 1).
            If Replace(h_SQL, vbNewLine, "") Like "--*" Then        'コメント行であるとき
                h_iCmtOn = 2                                        '破壊指定
            Else
                h_iCmtOn = 1                                        '組込指定
            End If
        End If
        Dim w_Lin() As String = Split(h_SQL, vbNewLine)       'SQLのライン分割

        For iFmx = 1 To w_Lin.Length
            '       先頭ダミーを除く
            If h_SQL Like vbNewLine & "*" And iFmx = 1 Then
                Continue For
            End If
            '       最終ダミーを除く
            If h_SQL Like "*" & vbNewLine And iFmx = w_Lin.Length Then
                w_sRtn = w_sRtn & vbNewLine
            Else
                If h_iCmtOn = 1 Then
                    '           改行もしくはコメント
                    w_sRtn = w_sRtn & IIf(iFmx = 1, "", vbNewLine) & SQL_COMENT & w_Lin(iFmx - 1)         'コメントの組込
                Else
                    ' In mode 2 lines starting with "--" lose exactly the SQL_COMENT length.
                    ' Lines without the prefix are kept as they are.
                    If w_Lin(iFmx - 1) Like "--*" Then
                        '           改行の後に活かすもの
                        w_sRtn = w_sRtn & IIf(iFmx = 1, "", vbNewLine) & Mid(w_Lin(iFmx - 1), SQL_COMENT.Length + 1)       'コメントの削除
                    Else
                        w_sRtn = w_sRtn & IIf(iFmx = 1, "", vbNewLine) & w_Lin(iFmx - 1)
                    End If
                End If
            End If
        Next

        Return w_sRtn

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : CnvHexData
    '   処理名       : データをＨＥＸデータのカンマ付き文字列に変換
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function CnvHexData(ByVal h_sData As String, Optional h_sTab As String = " ") As String
        ' Empty input returns "". A character outside the basic plane is two UTF-16 units, so Mid
        ' yields two characters and the result has two 4-digit groups for it.
        Dim iFmx As Integer         '添字
        Dim w_sRtn As String = ""   'HEX文字列
        For iFmx = 1 To Len(h_sData)
            ' Each character becomes its UTF-16 code in hexadecimal, padded on the left and cut to
            ' the last 4 digits, joined with h_sTab. Example: "AB" gives "0041 0042", a tab
            ' "0009", and "あ" gives "3042".
            w_sRtn = w_sRtn & IIf(iFmx = 1, "", h_sTab) & Right("000" & Hex(AscW(Mid(h_sData, iFmx, 1))), 4)
        Next

        Return w_sRtn

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : GetSelectIndex
    '   処理名       : ファイル名よりコンボボックス選択項目の取得
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetSelectIndex(ByVal h_sFileName As String) As Integer

        ' The extension is compared upper-cased, so "a.Csv" gives 2 and "page.html" gives 8. Any
        ' other extension, including tsv or txt, gives 0, which OpenConnection treats as
        ' fixed-length.
        Dim iSelectIndex As Integer = 0

        Select Case g_clsCmnFile.CnvFNExtensionName(h_sFileName, False).ToUpper
            Case ("CSV")
                iSelectIndex = 2                'A2 : CSV
            Case ("XLS")
                iSelectIndex = 4                'A4 : Excel
            Case ("XML")
                iSelectIndex = 6                'A6 : XML
            Case ("HTM"), ("HTML")
                iSelectIndex = 8                'A8 : HTML
            Case Else
                iSelectIndex = 0
        End Select

        Return iSelectIndex

    End Function
    '------------------------------------------------------------------------------
    '   関数名       : GetSheetName
    '   処理名       : ファイル名よりシート名の取得
    '   機能概略     : 
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetSheetName(ByVal h_sXlsFileName As String) As String
        '       Excel操作
        '   参考     https://msdn.microsoft.com/ja-jp/library/office/ff198017.aspx

        Dim oApp As Object = vbNull
        ' Uses late-bound COM automation, allowed by Option Strict Off, through the
        ' "Excel.Application" ProgID. Only NullReferenceException is caught and returns "". Any
        ' other exception propagates after the Finally block closes the book and quits the
        ' application.
        Dim oBook As Object = vbNull
        Dim oSheet As Object = vbNull

        Try   'エクセルの起動
            oApp = CreateObject("Excel.Application")
            ' With DisplayAlerts off, the application shows no prompts while opening and closing
            ' the workbook. The setting is restored just before Quit.
            oApp.application.displayalerts = False
            'ブックを開く
            oBook = oApp.workbooks.open(h_sXlsFileName)
            '最初のシート
            oSheet = oBook.worksheets(1)
            ' Worksheets is a 1-based COM collection, so index 1 is the first sheet. Because the
            ' Return is inside Try, the Finally block still closes the workbook and quits the
            ' application before the caller gets the name.
            Return oSheet.name

        Catch ex As NullReferenceException

            Return ""

        Finally
            'シート
            oSheet = Nothing
            'ブックを閉じる
            oBook.close()
            oSheet = Nothing
            oBook = Nothing
            'エクセルの後始末  
            oApp.application.displayalerts = True
            oApp.Quit()
            oApp = Nothing
        End Try


    End Function

    '------------------------------------------------------------------------------
    '   関数名       : GetTitleName
    '   処理名       : 
    '   機能概略     : HTMLファイル名の<TITLE>の取得
    '   備考         : 
    '------------------------------------------------------------------------------
    '   引数説明     : 
    '   処理概要     : 
    '   返り値       : 
    '------------------------------------------------------------------------------
    Public Function GetTitleName(ByVal h_sHtmFileName As String) As String
        ' Returns the text after the first "<TITLE>", cut at "</TITLE>" only if that tag is on the
        ' same line. Every line is upper-cased first, so "<title>Sales List</title>" gives "SALES
        ' LIST". A missing file or a file with no title gives "".
        Dim iTitle As Integer = 0       'タイトル位置
        Dim fm_fle As Int16               'ファイルハンドル
        Dim w_sData As String = ""      'データ

        Try
            '   HTMLのオープン
            If g_clsCmnFile.ChkFNFile(h_sHtmFileName) Then
                fm_fle = FreeFile()                      'ファイルを開く
                FileOpen(fm_fle, h_sHtmFileName, OpenMode.Input)
                Do While EOF(fm_fle) = False                    '入力ファイ終わりまで
                    System.Windows.Forms.Application.DoEvents()
                    g_sTmp = LineInput(fm_fle).ToUpper      'レコードの取得

                    iTitle = InStr(g_sTmp, HTM_TITLE_ST)       '
                    If iTitle > 0 Then                         '<TITLE>のとき
                        w_sData = Mid(g_sTmp, iTitle + Len(HTM_TITLE_ST))       'タイトルより以降の取得
                        iTitle = InStr(w_sData, HTM_TITLE_ED)        '</TITLE>の位置を求める
                        If iTitle > 0 Then                         '</TITLE>のとき
                            w_sData = Mid(w_sData, 1, iTitle - 1)    'タイトル抽出
                        End If
                        Exit Do
                    End If
                Loop
                FileClose(fm_fle)               'ファイルのクローズ
            End If

            Return w_sData                  '戻り項目

        Catch ex As NullReferenceException       'HTML以外の時
            Return "ﾀｲﾄﾙ不明"

        Finally
            fm_fle = 0
        End Try

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : LinqFromX
    '   処理名       : Linq条件文より　ＤＢ抽出（未使用）
    '------------------------------------------------------------------------------
    Public Function LinqFromX(ByVal h_sLinqSQL As String,
                ByVal h_dDataSet As DataSet,
                    ByRef h_oLinqSet As System.Data.EnumerableRowCollection(Of System.Data.DataRow)) As Boolean

    End Function

    '------------------------------------------------------------------------------
    '   関数名       : LinqFrom
    '   処理名       : Linq条件文より　ＤＢ抽出
    '
    '   機能         : VBのコードをコンパイルして実行 
    '
    '------------------------------------------------------------------------------
    Public Function LinqFrom(ByVal h_sLinqSQL As String,
                ByVal h_dDataSet As DataSet,
                    ByRef h_oLinqSet As System.Data.EnumerableRowCollection(Of System.Data.DataRow)) As Boolean
        ' Wraps h_sLinqSQL in a generated module, compiles it, and calls it through reflection to
        ' replace h_oLinqSet. It returns True on success. On a compile or run failure it shows the
        ' compiler output with the exception message and returns False. h_dDataSet is not passed
        ' to the generated code.
        Dim sErrorMessages As String = ""
        Try
            'code to get the mods in the source file  
            Dim sCode As New System.Text.StringBuilder

            sCode.AppendLine("Imports System")
            sCode.AppendLine("Imports System.Data")      'DataRow の LINQ (EnumerableRowCollectionExtensions)
            sCode.AppendLine("Module modLinqCmd")
            ' The generated function receives only h_sLinqSQL and the incoming h_oLinqSet. For
            ' example, "h_oLinqSet.Where(Function(r) r.Field(Of String)(""NAME"") = ""A"")"
            ' filters the rows passed in.
            sCode.AppendLine("Public Function GetFromLnq(ByVal h_sLinqSQL As String, ByRef h_oLinqSet As System.Data.EnumerableRowCollection(Of System.Data.DataRow)) As Boolean")
            ' The text is pasted as the right-hand side of one assignment line. It must be a
            ' single-line VB expression that gives EnumerableRowCollection(Of DataRow); it may
            ' query the rows handed in as h_oLinqSet.
            sCode.AppendLine("h_oLinqSet = " + h_sLinqSQL)
            sCode.AppendLine("GetFromLnq = True")
            sCode.AppendLine("End Function")
            sCode.AppendLine("End Module")

            ' Create the compiler.
            Dim comp_parameters As New System.CodeDom.Compiler.CompilerParameters
            Dim vbc As New Microsoft.VisualBasic.VBCodeProvider
            ' GenerateExecutable keeps its default of False, so the output is a library written to
            ' the desktop as test.exe. Each call overwrites it.
            comp_parameters.OutputAssembly = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "test.exe")

            ' System.Core and System.Data.DataSetExtensions supply the LINQ operators and DataRow
            ' extensions, such as Field(Of T), that the expression can use.
            comp_parameters.ReferencedAssemblies.Add("System.Windows.Forms.dll")
            comp_parameters.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
            comp_parameters.ReferencedAssemblies.Add("System.dll")
            comp_parameters.ReferencedAssemblies.Add("System.Drawing.dll")
            comp_parameters.ReferencedAssemblies.Add("System.Data.dll")
            comp_parameters.ReferencedAssemblies.Add("System.Core.dll")
            comp_parameters.ReferencedAssemblies.Add("System.Data.DataSetExtensions.dll")

            comp_parameters.GenerateInMemory = False

            ' Compile errors do not throw here. They only fill cr.Errors, which the next check
            ' turns into an exception so the Catch block shows the collected compiler output.
            Dim cr As System.CodeDom.Compiler.CompilerResults = vbc.CompileAssemblyFromSource(comp_parameters, sCode.ToString)

            'obtain the result   
            For Each s As String In cr.Output
                sErrorMessages += s & Environment.NewLine
            Next

            'コンパイルエラーのときは、前回の test.exe を読まずに出力を表示する
            If cr.Errors.HasErrors Then Throw New InvalidOperationException("コンパイルに失敗しました。")

            '実行
            Dim asm As System.Reflection.Assembly = cr.CompiledAssembly
            ' The generated module is named modLinqCmd, and its function is GetFromLnq. A module's
            ' function is Shared, so it is invoked without an instance; h_oLinqSet comes back ByRef.
            Dim t As Type = asm.GetType("modLinqCmd")
            ' Reflection copies ByRef outputs back into the argument array, so the new collection
            ' is read from oArgs(1) after the call.
            Dim oArgs() As Object = {h_sLinqSQL, h_oLinqSet}
            Dim result As Boolean = t.InvokeMember("GetFromLnq",
                                    Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static,
                                    Nothing, Nothing, oArgs)
            h_oLinqSet = oArgs(1)

            ' cr.Errors can still hold warnings at this point. They are only added to
            ' sErrorMessages, which is displayed solely by the Catch block.
            If cr.Errors.Count > 0 Then

                For Each oErr As CodeDom.Compiler.CompilerError In cr.Errors
                    sErrorMessages += "Line number " & CStr(oErr.Line) & ", Error Number: " & oErr.ErrorNumber & ", '" & _
                        oErr.ErrorText & ";" & Environment.NewLine & Environment.NewLine
                Next

            End If

            ' This is the generated function's own result, which its code always sets to True once
            ' the assignment succeeds.
            Return result

        Catch ex As Exception
            'コンパイル・実行の失敗は、コンパイラの出力と共に表示する
            MsgBox(sErrorMessages & ex.Message, MsgBoxStyle.Exclamation, "LinqFrom")
        End Try


    End Function

End Module
