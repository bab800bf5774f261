' Reads tabular data into a DataSet, either from a file through the Jet OLE DB provider or
' DataSet.ReadXml, or from an ODBC data source, chosen by a numeric connection mode. It can also
' run an ODBC statement that returns no rows. Callers set the mode, file paths, connection values
' and SQL text through the properties, may check them with ChkAllPropaty, then call GetDataSet,
' ChkOdbcCon or ExeOdbcCmd. Each of these builds its string with GetConStr and reports its
' outcome, success included, as text in sErrMess. Column and table details go into the public
' arrays g_fldInfo and g_tblInfo, whose slot 0 holds no column or table of its own.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Data.DataSet
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

''' <summary>
''' An instance keeps all settings and results in fields, so it serves one connection setting at a
''' time. Every public call after New overwrites the status text, record count, DataSet or info
''' arrays left by the previous call, so callers must read the results they need before the next
''' call.
''' </summary>
Public Class clsConData

    ' *********************************************************************************
    ' **  機能      :データアクセスクラス
    ' *********************************************************************************


    ' ******************************************************************************
    ' ***   構造体宣言
    ' ******************************************************************************
    Structure g_typTblInfo      '   Recordset Table/View Information Structure
        ''' <summary>
        ''' One entry of a table list. GetTblInfo fills the three strings from the TABLE_SCHEM,
        ''' TABLE_NAME and TABLE_TYPE columns of the list passed to it, in that order.
        ''' </summary>
        Dim g_sTblSche As String
        Dim g_sTblName As String
        Dim g_sTblType As String
    End Structure

    ''' <summary>
    ''' One result column as GetFldInfoTbl, GetFldInfoSpc or GetFldInfoIni describe it. Slot 0 of
    ''' the array of these holds running totals instead of a column.
    ''' </summary>
    Structure g_typFldInfo      '   Recordset column Information structure
        Dim g_sFldName As String
        ''' <summary>
        ''' Type text. From a schema table it is the full .NET type name, such as System.Int32. From
        ''' schema.ini it is reduced to 'int' or 'string'. GetFldInfoSpc sets 'string' for every
        ''' column.
        ''' </summary>
        Dim g_sFldType As String
        ''' <summary>
        ''' One-letter class: '9' for the numeric type names each filler method lists, 'X' for the
        ''' character names, and '?' for anything else.
        ''' </summary>
        Dim g_sFldTypX As String
        ''' <summary>
        ''' Column width as the source gives it, from ColumnSize or the schema.ini Width, and 0 when
        ''' nothing is known. In slot 0 it is the sum over all columns, which the messages report as
        ''' bytes per record.
        ''' </summary>
        Dim g_iFldSize As Integer
        ''' <summary>
        ''' NumericPrecision from a schema table. GetFldInfoIni stores the Width here a second time.
        ''' Slot 0 sums this field as well.
        ''' </summary>
        Dim g_iFldSizN As Integer
        ''' <summary>
        ''' IsUnique and IsKey from a schema table, turned into numbers by Val. The schema.ini and
        ''' plain-file paths leave both at 0.
        ''' </summary>
        Dim g_iFldUniq As Integer
        Dim g_iFldPkey As Integer
        ''' <summary>
        ''' ProviderType text from a schema table, or the mode label from GetDriverName for the file
        ''' modes.
        ''' </summary>
        Dim g_sFldPovi As String
        ''' <summary>
        ''' BaseTableName from a schema table, or the data file's name for the file modes.
        ''' </summary>
        Dim g_sFldTble As String
    End Structure

    ' ***   テーブル情報／フィールド情報
    Public g_tblInfo() As g_typTblInfo
    ''' <summary>
    ''' Both arrays are sized with ReDim to count plus one, so entries run from 1 to the count. Slot
    ''' 0 of g_fldInfo carries the size totals and slot 0 of g_tblInfo stays blank. They are public,
    ''' and each fill replaces them instead of adding to them.
    ''' </summary>
    Public g_fldInfo() As g_typFldInfo

    ' ******************************************************************************
    ' ***   定数宣言
    ' ******************************************************************************
    Private Const ECD_STR As String = "shift_jis"
    ''' <summary>
    ''' The Jet text driver takes its column definitions from a file of this name in the data
    ''' folder, so GetDataSet copies the chosen schema file there under this name. GetFldInfoIni
    ''' decodes the schema file with the shift_jis encoding named above.
    ''' </summary>
    Private Const SCH_FLE As String = "schema.ini"

    ' ***   sql select command identify constant.
    Private Const SQL_CMD_01 As String = "SELECT"
    Private Const SQL_CMD_02 As String = "INSERT"
    Private Const SQL_CMD_03 As String = "UPDATE"
    Private Const SQL_CMD_04 As String = "DELETE"

    ''' <summary>
    ''' Suffix that CnvFileName puts before the extension to name the converted copy of a mode-110
    ''' file, so that in.txt becomes in_cl.txt in the same folder.
    ''' </summary>
    Private Const DEF_CRLF_FLE As String = "_cl"

    ' ******************************************************************************
    ' ***   一般オブジェクト定義
    ' ******************************************************************************
    ' ***   独自クラス定義
    Private clsGetCopy As clsGetCopy.clsGetCopy
    ''' <summary>
    ''' Both helpers are created in New. All path checks, path splits and the schema copy in this
    ''' class go through clsCmnFile.
    ''' </summary>
    Private clsCmnFile As clsCmnFile.clsCmnFile

    ' ******************************************************************************
    ' ***   モジュールレベル変数宣言(Set,Get)
    ' ******************************************************************************
    Private iConMode As Integer              ' ***   接続モード
    ''' <summary>
    ''' Connection mode code. Codes 110 to 171 name file formats read through Jet or ReadXml. Code
    ''' 210 is an ODBC data source name. Codes 220 to 270 are server modes for which GetConStr
    ''' builds a string but GetDataSet loads nothing.
    ''' </summary>
    Private sDatFile As String               ' ***   データファイル名称
    Private sSchFile As String               ' ***   スキーマファイル名称
    ''' <summary>
    ''' Status text, not only errors. Checks and loads also write success messages here, so a caller
    ''' reads ptyErrMess after any call, whatever its result.
    ''' </summary>
    Private sErrMess As String               ' ***   エラーメッセージ

    Private sConDsnm As String               ' ***   データーソース名称
    Private sConHost As String               ' ***   データーソースサーバー(Host)名称
    Private sConUser As String               ' ***   データーソースユーザー名称
    Private sConPass As String               ' ***   データーソースパスワード名称
    Private sConDriv As String               ' ***   データープロバイダー名称

    ''' <summary>
    ''' Set only by GetConStr, as a side effect of building a string. sConName is the display name,
    ''' usually the data file name, and sConFile is a label for the medium.
    ''' </summary>
    Private sConName As String               ' ***   データベースプロバイダーnのサーバー(接続名)
    Private sConFile As String               ' ***   データベースプロバイダーnのフィル(表示名)

    ' ***   モジュールレベル変数宣言(Get)
    Private sSqlCommand As String            ' ***   SQLコマンド
    ''' <summary>
    ''' Holds the DataSet built by the last GetDataSet that got as far as its first table. The
    ''' field-info methods read that first table.
    ''' </summary>
    Private dDatSet As DataSet               ' ***   データセットワーク
    ''' <summary>
    ''' When True, GetDataSet also fills g_fldInfo after loading, but only if at least one row came
    ''' back.
    ''' </summary>
    Private bFldInfo As Boolean = False      ' ***   内部フィールド情報保存モードフラグ
    ''' <summary>
    ''' After GetDataSet, the number of rows in the first loaded table. After ExeOdbcCmd, the value
    ''' ExecuteNonQuery returned.
    ''' </summary>
    Private iRecCnt As Integer               ' ***   カウンタ
    ''' <summary>
    ''' Chooses whether Fill targets a new table added to the DataSet or the DataSet itself. Either
    ''' way the result lands in Tables(0), which is all the rest of the class reads.
    ''' </summary>
    Private bFldKata As Boolean = False      ' ***   項目の型指定モードフラグ
    ''' <summary>
    ''' Fixed record length in bytes, passed to CnvFileData as the chunk size when mode 110 is
    ''' loaded with conversion.
    ''' </summary>
    Private iRecSize As Integer
    ' ***   Registry関係API定数定義
    ' レジストリ データ値型
    Private Const REG_SZ As Long = 1
    Private Const REG_DWORD As Long = 4
    ' ルート キー名
    Private Const HKEY_CLASSES_ROOT = &H80000000
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_USERS = &H80000003
    ' 処理ステータス
    Private Const ERROR_NONE = 0
    Private Const ERROR_BADDB = 1
    Private Const ERROR_BADKEY = 2
    Private Const ERROR_CANTOPEN = 3
    Private Const ERROR_CANTREAD = 4
    Private Const ERROR_CANTWRITE = 5
    Private Const ERROR_OUTOFMEMORY = 6
    Private Const ERROR_ARENA_TRASHED = 7
    Private Const ERROR_ACCESS_DENIED = 8
    Private Const ERROR_INVALID_PARAMETERS = 87
    Private Const ERROR_NO_MORE_ITEMS = 259
    ' アクセス許可フラグ
    Private Const KEY_QUERY_VALUE = &H1
    Private Const KEY_SET_VALUE = &H2
    Private Const KEY_ALL_ACCESS = &H3F
    ' レジストリ キー名 ルートからのパス
    Private Const sKeyName As String = "SOFTWARE\Microsoft\Jet\4.0\Engines\Text"
    ' サブキー名
    Private Const sValueName As String = "DisabledExtensions"

    ''' <summary>
    ''' Text that UpdSchemaReg2 puts in front of the new extension when it rewrites the registry
    ''' value.
    ''' </summary>
    Private supportExtentionName As String

    ' エクスターナルAPIを宣言(レジストリ関係)
    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Long) As Long
    ''' <summary>
    ''' Win32 registry entry points used by UpdSchemaReg2. A Declare without a character-set keyword
    ''' marshals strings as ANSI, which matches the A-suffixed aliases.
    ''' </summary>
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Long, ByVal lpSubKey As String, ByVal ulOptions As Long, ByVal samDesired As Long, ByRef phkResult As Long) As Long
    Public Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal lpReserved As Long, ByVal lpType As Long, ByVal lpData As Long, ByVal lpcbData As Long) As Long
    Public Declare Function RegSetValueEx Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Long, ByVal lpValueName As String, ByVal Reserved As Long, ByVal dwType As Long, ByVal lpData As Object, ByVal cbData As Long) As Long


    ' ***************************************************************************************
    ' ***   コンストラクター
    ' ***************************************************************************************
    Public Sub New()
        ' Clear runs before the helper objects exist. This works because Clear touches only the
        ' DataSet, the counters and the arrays. An error is stored in sErrMess instead of being
        ' thrown, so the caller gets a constructed object and must read ptyErrMess to learn of the
        ' failure.
        On Error GoTo SUB_ERR

        Call Clear()

        clsGetCopy = New clsGetCopy.clsGetCopy
        clsCmnFile = New clsCmnFile.clsCmnFile

        Exit Sub
SUB_ERR:
        sErrMess = "clsConData.New() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
                & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

    End Sub


    ' ******************************************************************************
    ' ***   プロパティ処理
    ' ******************************************************************************

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConMode() As Integer
        Get
            ptyConMode = iConMode
        End Get
        Set(ByVal h_iValue As Integer)
            ' No range check is made. An unknown code is accepted here, then rejected by
            ' ChkAllPropaty, and GetConStr turns it into an empty string.
            iConMode = h_iValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyDatFile() As String
        Get
            ptyDatFile = sDatFile
        End Get
        Set(ByVal h_sValue As String)
            ' Full path of the data file. The file modes derive the folder, the file name and, for
            ' mode 110, the _cl copy name from it.
            sDatFile = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptySchFile() As String
        Get
            ptySchFile = sSchFile
        End Get
        Set(ByVal h_sValue As String)
            ' Path of a schema.ini-style file. GetDataSet copies it into the data folder when it
            ' names any other place. GetFldInfoIni reads column widths from this path, not from
            ' the copy.
            sSchFile = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConDsnm() As String
        Get
            ptyConDsnm = sConDsnm
        End Get
        Set(ByVal h_sValue As String)
            ' Data source name. It is also used as the Location for mode 250 and the Database for
            ' mode 260, and it appears in the ChkOdbcCon and ExeOdbcCmd messages.
            sConDsnm = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConHost() As String
        Get
            ptyConHost = sConHost
        End Get
        Set(ByVal h_sValue As String)
            ' Server name, used by modes 220, 230, 260 and 270.
            sConHost = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConUser() As String
        Get
            ptyConUser = sConUser
        End Get
        Set(ByVal h_sValue As String)
            sConUser = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConPass() As String
        Get
            ptyConPass = sConPass
        End Get
        Set(ByVal h_sValue As String)
            sConPass = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyConDriv() As String
        Get
            ptyConDriv = sConDriv
        End Get
        Set(ByVal h_sValue As String)
            ' Within this class only ChkPram uses this value, and only to require that it is not
            ' blank. GetConStr puts it into no string.
            sConDriv = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 受付けないモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public ReadOnly Property ptyErrMess() As String
        Get
            ptyErrMess = sErrMess
        End Get
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptySqlCommand() As String
        Get
            ptySqlCommand = sSqlCommand
        End Get
        Set(ByVal h_sValue As String)
            ' Passed unchanged to the OLE DB or ODBC command. For the folder-based text modes the
            ' FROM clause names the file. GetDataSet replaces the text with a fixed description
            ' for modes 140 and 141.
            sSqlCommand = h_sValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 受付けないモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public ReadOnly Property ptyDatSet() As DataSet
        Get
            ' Returns the DataSet object itself, not a copy. Changes made by the caller are seen
            ' by the field-info methods until the next load replaces it.
            ptyDatSet = dDatSet
        End Get
    End Property

    ' 呼び出し元からの設定値を
    ' 受付けないモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public ReadOnly Property ptyConName() As String
        Get
            ptyConName = sConName
        End Get
    End Property

    ' 呼び出し元からの設定値を
    ' 受付けないモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public ReadOnly Property ptyConFile() As String
        Get
            ptyConFile = sConFile
        End Get
    End Property

    ' 呼び出し元からの設定値を
    ' 受付けないモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public ReadOnly Property ptyRecordCount() As String
        Get
            ' Converted from the integer each time it is read.
            ptyRecordCount = CStr(iRecCnt)
        End Get
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyFldInfo() As Boolean
        Get
            ptyFldInfo = bFldInfo
        End Get
        Set(ByVal h_bValue As Boolean)
            bFldInfo = h_bValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入し
    ' 項目を片仮名化する
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyFldKata() As Boolean
        Get
            ptyFldKata = bFldKata
        End Get
        Set(ByVal h_bValue As Boolean)
            ' In this class, only the choice of Fill target in GetDataSet depends on this flag.
            bFldKata = h_bValue
        End Set
    End Property

    ' 呼び出し元からの設定値を
    ' 無条件にモジュールレベル変数へ代入する処理
    ' <in>   Set  自己クラス呼び出し元からの値
    ' <out>  なし
    ' <Get>  自己クラス呼び出し元への返値
    ' <Set>  自己クラス呼び出し元からコピーする値
    Public Property ptyRecSize() As Integer
        Get
            ptyRecSize = iRecSize
        End Get
        Set(ByVal h_iValue As Integer)
            ' New and Clear both reset this to 0. Set it after them and before calling
            ' GetDataSet(True) in mode 110.
            iRecSize = h_iValue
        End Set
    End Property


    ' ******************************************************************************
    ' ***   メディアタイプ処理
    ' ******************************************************************************

    ' *********************************************************************************************
    ' ***   Public Function Clear() As Boolean
    ' ***
    ' ***   機能        : クラスの初期化設定子
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   Clear       : TRUE 常に
    ' *********************************************************************************************
    Public Sub Clear()

        ' DataSet.Clear removes rows but keeps the tables and columns, so ptyDatSet still shows
        ' the old structure until the next GetDataSet. Errors jump to an empty handler and are
        ' dropped.
        On Error GoTo SUB_ERR


        ' ******************************************************************************
        ' ***   初期設定
        ' ******************************************************************************
        If Not dDatSet Is Nothing Then
            dDatSet.Clear()
        End If
        iRecCnt = 0
        iRecSize = 0

        ' Both arrays shrink back to a single slot 0 with zeroed values. This also wipes any field
        ' or table info from an earlier call.
        ClrTblInfo()
        ClrFldInfo()

        Exit Sub
SUB_ERR:
        ' ******************************************************************************
        ' ***   エラー処理
        ' ******************************************************************************

    End Sub


    ' *********************************************************************************************
    ' ***   Public Sub ChkAllPropaty() As Boolean
    ' ***
    ' ***   機能        : プロパチィの必要有効性を判断する。
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   Clear       : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Public Function ChkAllPropaty() As Boolean

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Select Case iConMode
            ' *********************************************************************
            ' 埋込レコードモードの処理
            Case 110, 111
                ' ***   データファイル名
                If ChkDatFile(sDatFile) = False Then
                    ' Exit Function leaves the result at its default False. The failed check has
                    ' already put its reason in sErrMess. When every check passes, the last
                    ' check's success message stays in sErrMess.
                    Exit Function
                End If

                ' ***   スキーマファイル名
                If ChkSchFile(sSchFile) = False Then
                    Exit Function
                End If

            ' Other file modes check only the data file, so the schema path may be blank for them.
            Case 120, 121, 130, 131, 140, 141, 150, 160, 170, 171
                ' ***   データファイル名
                If ChkDatFile(sDatFile) = False Then
                    Exit Function
                End If

            ' Connection modes need the values checked by ChkPram instead of a file.
            Case 210, 220, 230, 240, 250, 260, 270
                ' ***   接続パラメータ
                If ChkPram() = False Then
                    Exit Function
                End If

            Case Else
                ' Any other code fails with a generic message. A new mode code must be added here
                ' as well as in GetConStr and GetDataSet.
                sErrMess = "パラメータチェックが未定義。"
                Exit Function
        End Select


        ' ******************************************************************************
        ' ***   終了処理
        ' ******************************************************************************
        Return True

    End Function

    ' *********************************************************************************************
    ' ***   #Private Function ChkDatFile(h_sFileName As String) As Boolean
    ' ***
    ' ***   機能        : データファイルの有効性を判断する。
    ' ***
    ' ***   引き数      : h_sFileName データファイル名称
    ' ***   戻り値      :
    ' ***
    ' ***   Clear       : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Private Function ChkDatFile(ByVal h_sFileName As String) As Boolean

        ' Checks run from cheapest to costliest: a blank name first, then each path part as split
        ' by clsCmnFile, then whether the file exists. Each failure returns False with its own
        ' reason. An exception lands in FUNC_ERR and also returns False.
        On Error GoTo FUNC_ERR

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        'データファイル名称が未定
        If Trim(h_sFileName) = "" Then
            sErrMess = "データファイルが指定されていません。"
            Exit Function
        End If

        '指定されたデータファイル形状が不正
        If clsCmnFile.CnvFNBaseName(h_sFileName, False) = "" Then
            sErrMess = "指定されたデータファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNExtensionName(h_sFileName, False) = "" Then
            sErrMess = "指定されたデータファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNDriveName(h_sFileName, False) = "" Then
            sErrMess = "指定されたデータファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNFolderName(h_sFileName, False) = "" Then
            sErrMess = "指定されたデータファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNFullPathName(h_sFileName, False) = "" Then
            sErrMess = "指定されたデータファイルが不正です。"
            Exit Function
        End If

        '指定されたデータファイルの形状は正確ではあるが、形跡が無い
        If clsCmnFile.ChkFNFile(h_sFileName) = False Then
            sErrMess = "指定されたデータファイルが見つかりません。"
            Exit Function
        End If

        ' Even on success sErrMess gets a message, which ChkAllPropaty leaves in place when it
        ' returns True.
        sErrMess = "データファイル" & h_sFileName & "を作成します。"

        ' ******************************************************************************
        ' ***   終了処理
        ' ******************************************************************************
        Return True

        ' ******************************************************************************
        ' ***   エラー処理
        ' ******************************************************************************
FUNC_ERR:

        sErrMess = "clsConData.ChkDatFile() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

    End Function


    ' *********************************************************************************************
    ' ***   #Private Function ChkSchFile(h_sFileName As String) As Boolean
    ' ***
    ' ***   機能        : スキーマファイルの有効性を判断する。
    ' ***
    ' ***   引き数      : h_sFileName スキーマファイル名称
    ' ***   戻り値      :
    ' ***
    ' ***   Clear       : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Private Function ChkSchFile(ByVal h_sFileName As String) As Boolean

        ' The same blank and path-part checks as ChkDatFile, in the same order, with the same
        ' False-on-failure rule.
        On Error GoTo FUNC_ERR

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        'スキーマファイル名称が未定
        If Trim(h_sFileName) = "" Then
            sErrMess = "スキーマファイルが指定されていません。"
            Exit Function
        End If

        '指定されたスキーマファイル形状が不正
        If clsCmnFile.CnvFNBaseName(h_sFileName, False) = "" Then
            sErrMess = "指定されたスキーマファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNExtensionName(h_sFileName, False) = "" Then
            sErrMess = "指定されたスキーマファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNDriveName(h_sFileName, False) = "" Then
            sErrMess = "指定されたスキーマファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNFolderName(h_sFileName, False) = "" Then
            sErrMess = "指定されたスキーマファイルが不正です。"
            Exit Function
        End If
        If clsCmnFile.CnvFNFullPathName(h_sFileName, False) = "" Then
            sErrMess = "指定されたスキーマファイルが不正です。"
            Exit Function
        End If

        '指定されたスキーマファイルの形状は正確ではあるが、形跡が無い
        If clsCmnFile.ChkFNFolder(clsCmnFile.CnvFNFolderName(h_sFileName, False)) = False Then
            sErrMess = "指定されたスキーマフォルダが見つかりません。"
            Exit Function
        End If

        sErrMess = "スキーマファイル" & h_sFileName & "を作成します。"

        ' ******************************************************************************
        ' ***   終了処理
        ' ******************************************************************************
        Return True

        ' ******************************************************************************
        ' ***   エラー処理
        ' ******************************************************************************
FUNC_ERR:

        sErrMess = "clsConData.ChkSheFile() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

    End Function


    ' *********************************************************************************************
    ' ***   #Private Function ChkPram() As Boolean
    ' ***
    ' ***   機能        : 接続パラメータの有効性を判断する。
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   ChkPram     : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Private Function ChkPram() As Boolean

        ' Checks the driver, data source, user and password, in that order. It stops at the first
        ' one that is blank after trimming.
        On Error GoTo FUNC_ERR

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        'ドライバ名が未定 
        If Trim(sConDriv) = "" Then
            sErrMess = "ドライバ名が指定されていません。"
            Exit Function
        End If

        'データソース名称が未定
        If Trim(sConDsnm) = "" Then
            sErrMess = "データソースが指定されていません。"
            Exit Function
        End If

        'ユーザー名称が未定
        If Trim(sConUser) = "" Then
            sErrMess = "ユーザーが指定されていません。"
            Exit Function
        End If

        'パスワードが未定
        If Trim(sConPass) = "" Then
            sErrMess = "パスワードが指定されていません。"
            Exit Function
        End If

        ' On success the message announces the connection string, and ChkAllPropaty passes it on
        ' unchanged.
        sErrMess = "ODBC接続文字列を作成します。"

        ' ******************************************************************************
        ' ***   終了処理
        ' ******************************************************************************
        Return True

        ' ******************************************************************************
        ' ***   エラー処理
        ' ******************************************************************************
FUNC_ERR:

        sErrMess = "clsConData.ChkPram() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
                & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

    End Function

    ' *********************************************************************************************
    ' ***   #Private Function GetConStr() As String
    ' ***
    ' ***   機能        : 指定接続モードに対応する接続パラメータの文字列を取得する。
    ' ***
    ' ***   引き数      : 接続モード
    ' ***   戻り値      : 接続文字列
    ' *********************************************************************************************
    Private Function GetConStr(ByVal h_iConMode As Integer) As String

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim GetConStr_Str As String


        ' ******************************************************************************
        ' ***   初期設定
        ' ******************************************************************************
        GetConStr_Str = ""


        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        'メディアがTSV
        Select Case h_iConMode
            '*************************************************************************
            '** coneciton mode 110
            Case 110
                ' Each branch rebuilds the string from empty, then records sConName and sConFile,
                ' which callers read through ptyConName and ptyConFile. For mode 110 the folder
                ' comes from the _cl copy's name, which lies in the same folder as the data file.
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                ' The Jet text driver treats the folder as the database and each file in it as a
                ' table. That is why only the folder goes into Data Source and the SQL names the
                ' file.
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFolderName(CnvFileName(sDatFile), False) & "\;"
                GetConStr_Str = GetConStr_Str & "Extended Properties=Text"

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "TSVﾃﾞｰﾀ"

                'メディアがTSV_+LF
            Case 111
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFolderName(sDatFile, False) & "\;"
                GetConStr_Str = GetConStr_Str & "Extended Properties=Text"

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "TSVﾃﾞｰﾀ(+Lf)"

                'メディアがCSV_-FNTYP
            Case 120
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFolderName(sDatFile, False) & "\;"
                ' With HDR=NO the first line is a data row and the driver supplies the column
                ' names. With HDR=YES, as in mode 121, the names come from the first line. The
                ' inner quotes keep both settings inside one Extended Properties value.
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "Text;HDR=NO" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "CSVﾃﾞｰﾀ"

                'メディアがCSV_+FNTYP
            Case 121
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFolderName(sDatFile, False) & "\;"
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "Text;HDR=YES" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "CSVﾃﾞｰﾀ(+Hed)"

                'メディアがXLS_-FNTYP
            Case 130
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0; "
                ' The spreadsheet, database and HTML modes point Data Source at the file itself,
                ' and the SQL then names a table inside that file.
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFullPathName(sDatFile, False) & ";"
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "Excel 8.0;HDR=NO" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "XLSﾃﾞｰﾀ"

                'メディアがXLS_+FNTYP
            Case 131
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0; "
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFullPathName(sDatFile, False) & ";"
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "Excel 8.0;HDR=YES" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "XLSﾃﾞｰﾀ(+Hed)"

                'メディアがXML_-FNTYP
            Case 140
                GetConStr_Str = ""
                ' The XML modes return a marker instead of a connection string. GetDataSet reads
                ' these files with ReadXml and opens no connection for them, so the marker shows
                ' up only in its error message.
                GetConStr_Str = GetConStr_Str & "<XML:ReadXml>"

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "XMLﾃﾞｰﾀ"

                'メディアがXML_+Enc
            Case 141
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "<XML:ReadXml+Enc>"

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "XMLﾃﾞｰﾀ(+Enc)"

                'メディアがMDB
            Case 150
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFullPathName(sDatFile, False)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "MDBﾃﾞｰﾀ"

                'メディアがLOK
            Case 160
                GetConStr_Str = ""

                sConName = clsCmnFile.CnvFNFullPathName("", False)
                sConFile = "LOKﾃﾞｰﾀ"

                'メディアがHTM_-FNTYP
            Case 170
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFullPathName(sDatFile, False) & ";"
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "HTML Import;HDR=No" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "HTMﾃﾞｰﾀ"

                'メディアがHTM_+FNTYP
            Case 171
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=Microsoft.Jet.OLEDB.4.0;"
                GetConStr_Str = GetConStr_Str & "Data Source=" & clsCmnFile.CnvFNFullPathName(sDatFile, False) & ";"
                GetConStr_Str = GetConStr_Str & "Extended Properties=" & Chr(34) & "HTML Import;HDR=Yes" & Chr(34)

                sConName = clsCmnFile.CnvFNFileName(sDatFile, False)
                sConFile = "HTMﾃﾞｰﾀ(+Hed)"

                'メディアがODBC
            Case 210
                GetConStr_Str = ""
                ' ODBC keywords. GetDataSet, ChkOdbcCon and ExeOdbcCmd all use this same string
                ' for mode 210.
                GetConStr_Str = GetConStr_Str & "dsn=" & sConDsnm & ";"
                GetConStr_Str = GetConStr_Str & "uid=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "pwd=" & sConPass

                sConName = sConDsnm
                sConFile = "ODBCﾃﾞｰﾀ"

                'メディアがSQL-SVR_2008
            Case 220
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Persist Security Info=False;"
                GetConStr_Str = GetConStr_Str & "User ID=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Password=" & sConPass & ";"
                GetConStr_Str = GetConStr_Str & "Initial Catalog=AdventureWorks;"
                GetConStr_Str = GetConStr_Str & "Server=" & sConHost

                sConName = "SQLServer2008"
                sConFile = "SQLServer"

                'メディアがO/R_11g
            Case 230
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Server=" & sConHost & ";"
                GetConStr_Str = GetConStr_Str & "User ID=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Password=" & sConPass

                sConName = "Oracle11g"
                sConFile = "Oracle"

                'メディアがDB/2
            Case 240
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Provider=IBMDADB2;"
                GetConStr_Str = GetConStr_Str & "DSN=" & sConDsnm & ";"
                GetConStr_Str = GetConStr_Str & "User ID=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Password=" & sConPass

                sConName = "DB2"
                sConFile = "DB2"

                'メディアがPstgreSQL
            Case 250
                GetConStr_Str = ""
                ' Data Source is fixed in the text, and sConDsnm is placed in Location.
                GetConStr_Str = GetConStr_Str & "Provider=PostgreSQL OLE DB Provider;Data Source=localhost;"
                GetConStr_Str = GetConStr_Str & "Location=" & sConDsnm & ";"
                GetConStr_Str = GetConStr_Str & "User ID=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Password=" & sConPass

                sConName = "PostgreSQL"
                sConFile = "PostgreSQL"

                'メディアがMySQL
            Case 260
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Driver={mySQL ODBC x.xx Driver};"
                GetConStr_Str = GetConStr_Str & "Server=" & sConHost & ";"
                ' Port, option value and character-set statement are fixed in the string. Only the
                ' host, database, user and password vary.
                GetConStr_Str = GetConStr_Str & "Port=3306;Option=131072;Stmt=SET CHARACTER SET SJIS;"
                GetConStr_Str = GetConStr_Str & "Database=" & sConDsnm & ";"
                GetConStr_Str = GetConStr_Str & "Uid=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Pwd=" & sConPass

                sConName = "MySQL"
                sConFile = "MySQL"

                'メディアがSymfoware
            Case 270
                GetConStr_Str = ""
                GetConStr_Str = GetConStr_Str & "Server=" & sConHost & ";"
                GetConStr_Str = GetConStr_Str & "User ID=" & sConUser & ";"
                GetConStr_Str = GetConStr_Str & "Password=" & sConPass

                sConName = "Symfoware"
                sConFile = "Symfoware"

            Case Else
                ' An unknown code gives an empty string and blank names.
                GetConStr_Str = ""
                sConName = ""
                sConFile = ""

        End Select

        ' ******************************************************************************
        ' ***   終了処理
        ' ******************************************************************************
        Return GetConStr_Str

    End Function

    ' *********************************************************************************************
    ' ***   Public Function GetDataSet() As Boolean
    ' ***
    ' ***   機能        : 指定接続モードに対応するデータセットを返す
    ' ***
    ' ***   引き数      : h_bCnvFile 
    ' ***   戻り値      :
    ' ***
    ' ***   GetDataSet  : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Public Function GetDataSet(Optional ByVal h_bCnvFile As Boolean = False) As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        '*** 
        Dim oleConData As New OleDb.OleDbConnection
        '   Handling Parameters
        Dim oleComData As New OleDb.OleDbCommand
        '
        Dim oleDapData As New OleDb.OleDbDataAdapter

        ' Loads data for the current iConMode into a new DataSet and, when bFldInfo is set, fills
        ' g_fldInfo. It returns True on success. On any failure it returns False, and sErrMess
        ' then holds the mode, the connection string and the SQL text. h_bCnvFile matters only for
        ' mode 110. Both OLE DB and ODBC objects are created, but only the branch for the mode
        ' uses them.
        Dim odbConData As New Odbc.OdbcConnection
        '   Handling Parameters
        Dim odbComData As New Odbc.OdbcCommand
        '
        Dim odbDapData As New Odbc.OdbcDataAdapter

        Dim objTblData As DataTable = Nothing


        '   Dataset workspace variable
        Dim dataSet_ws As New DataSet

        '*** Connection String
        Dim sConStr As String = ""

        ' The readers and the stream are declared outside the Try so that Finally can close
        ' whichever one a branch opened.
        Dim oleRedData As OleDb.OleDbDataReader
        Dim odbRedData As Odbc.OdbcDataReader
        Dim sr As StreamReader

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            ' ***   ***
            If (Trim(sSchFile) <> "") And (Trim(sSchFile).ToUpper <> (Trim(clsCmnFile.CnvFNFolderName(sDatFile, False) & "\" & SCH_FLE)).ToUpper()) Then
                ' ***   ***
                Call clsCmnFile.PrcFCCopy(sSchFile, clsCmnFile.CnvFNFolderName(sDatFile, False) & "\" & SCH_FLE)
            End If

            ' ***   ***
            iRecCnt = 0

            ' ***   ***
            sConStr = GetConStr(iConMode)

            '   Clear all tables
            Call dataSet_ws.Clear()

            ' By this point any schema file has been copied to the data folder as schema.ini,
            ' because the Jet text driver reads it only from there. The copy is skipped when the
            ' path is blank or already names that file, compared without regard to case. For
            ' example, data in D:\w and a schema at D:\s\a.ini lead to a copy at D:\w\schema.ini.
            ' sConStr has been built, which also refreshed ptyConName and ptyConFile.
            Select Case iConMode
                '**************************************************************
                '   mode 110 text / 111 text+lf / 120 csv / 121 csv+hed / 130 excel / 131 excel+hed
                Case 110, 111, 120, 121, 130, 131, 150, 160, 170, 171
                    ' Only mode 110 with h_bCnvFile True converts the file first. The copy is
                    ' written under the _cl name before Fill, because the connection below reads
                    ' whatever file the SQL names in that folder. iRecSize must hold the record
                    ' length in bytes beforehand. After Clear it is 0, which yields an empty copy.
                    If iConMode = 110 And h_bCnvFile = True Then
                        ' at the creation of TSV file, no defalt CRLF is added
                        If CnvFileData(sDatFile, CnvFileName(sDatFile), iRecSize, sErrMess) = False Then
                            ' Throwing sends control to the Catch, which rebuilds sErrMess. The
                            ' conversion's own message survives only as the part after the slash
                            ' in Err.Description.
                            Throw New System.Exception("改行コードの挿入に失敗しました。 /" & sErrMess)
                        End If
                    End If

                    '   Set Connect Property
                    oleConData.ConnectionString = sConStr

                    '   Event set connection to CommandObject
                    oleComData.Connection = oleConData

                    '   Set SQL command string to CommandObject(sql command only convert)
                    oleComData.CommandText = sSqlCommand

                    '   Event set CommandObject to DataAdapterObject
                    oleDapData.SelectCommand = oleComData

                    ' ***   データセットを生成する処理
                    If bFldKata = True Then
                        '   Event loading DataAdapterObject to DataSetObject
                        oleDapData.Fill(dataSet_ws.Tables.Add())
                    Else
                        '   Event loading DataAdapterObject to DataSetObject
                        oleDapData.Fill(dataSet_ws)
                    End If


                    '************************************************************
                    '   mode 140 xml / 141 xml+enc
                Case 140
                    ' ReadXml takes or infers the tables from the file and runs no SQL.
                    ' sSqlCommand is therefore replaced by a fixed description that names the
                    ' file.
                    dataSet_ws.ReadXml(clsCmnFile.CnvFNFullPathName(sDatFile, False))
                    sSqlCommand = "<固定>" & "select * from " & clsCmnFile.CnvFNFileName(sDatFile, False)

                Case 141
                    ' Mode 141 decodes the file with Encoding.Default through a StreamReader,
                    ' instead of letting ReadXml detect the encoding from the file.
                    sr = New StreamReader(clsCmnFile.CnvFNFullPathName(sDatFile, False), System.Text.Encoding.Default)
                    dataSet_ws.ReadXml(sr)
                    sSqlCommand = "<固定>" & "select * from " & clsCmnFile.CnvFNFileName(sDatFile, False)

                    ' The reader is closed and set to Nothing here, so the check in Finally skips
                    ' it.
                    sr.Close()
                    sr.Dispose()
                    sr = Nothing

                    '************************************************************
                    '   mode 210
                Case 210
                    '   Set Connect Property
                    odbConData.ConnectionString = sConStr

                    '   Event set connection to CommandObject
                    odbComData.Connection = odbConData

                    '   Set SQL command string to CommandObject(sql command only convert)
                    odbComData.CommandText = sSqlCommand

                    '   Event set CommandObject to DataAdapterObject
                    odbDapData.SelectCommand = odbComData

                    ' ***   データセットを生成する処理
                    If bFldKata = True Then
                        '   Event loading DataAdapterObject to DataSetObject
                        odbDapData.Fill(dataSet_ws.Tables.Add())
                    Else
                        '   Event loading DataAdapterObject to DataSetObject
                        odbDapData.Fill(dataSet_ws)
                    End If

                    '************************************************************
                    '   mode 220,230,240,250,260,270
                Case 220, 230, 240, 250, 260, 270
            End Select

            ' ***   
            dDatSet = dataSet_ws
            ' Tables(0) is the first table filled or read. When no table was created, as in modes
            ' 220 to 270, this line raises and the Catch returns False.
            iRecCnt = dataSet_ws.Tables(0).Rows.Count

            ' ***   フィールド情報を生成する処理
            If bFldInfo = True And iRecCnt > 0 Then
                ' Each mode family has its own source of column details: schema.ini widths for 110
                ' and 111, names only for the other files and for XML, and the driver's schema
                ' table for 210.
                Select Case iConMode
                    ' 埋込レコードモードの処理
                    Case 110, 111
                        ' ***   ***
                        GetFldInfoIni(oleComData, sSchFile)

                    ' 通常データモードの処理
                    Case 120, 121, 130, 131, 150, 160, 170, 171
                        ' ***   ***
                        GetFldInfoSpc()

                    Case 140, 141
                        ' ***   ***
                        GetFldInfoSpc()

                    Case 210
                        ' ***   ***
                        odbConData.Open()
                        ' The query runs a second time, through a reader. The driver's column
                        ' sizes, key flags and base table names come from the reader's schema
                        ' table, not from the filled DataSet.
                        odbRedData = odbComData.ExecuteReader()
                        objTblData = odbRedData.GetSchemaTable()

                        ' ***   ***
                        GetFldInfoTbl(objTblData)

                        ' ***   ***
                        odbConData.Close()
                End Select
            End If

            ' ***   ***
            GetDataSet = True

            ' This success message replaces any message left by the field-info methods. It gives
            ' the number of tables in the DataSet and the row count of the first one.
            sErrMess = dataSet_ws.Tables.Count & "個のデータセット(" & iRecCnt & "レコード) を作成しました。"

            ' Exit Function inside Try still runs the Finally block, so the cleanup below happens
            ' on success too.
            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            ' ***   
            sErrMess = "clsConData.GetDataSet() でエラーが発生しました。" & vbCrLf & _
                    "iConMode=" & CStr(iConMode) & vbCrLf & _
                    sConStr & vbCrLf & _
                    (Err.Description) & vbCrLf & _
                    sSqlCommand & vbCrLf & _
                    "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
            '*** 
            oleConData = Nothing
            '   Handling Parameters
            oleComData = Nothing
            '
            oleDapData = Nothing
            '
            If odbRedData IsNot Nothing Then odbRedData.Close()
            ' Close on an ODBC connection that was never opened does nothing, so this line runs
            ' for every mode.
            odbConData.Close()
            odbConData = Nothing
            odbComData = Nothing
            odbDapData = Nothing

            If sr IsNot Nothing Then sr.Close()
            sr = Nothing
            ' Only the local reference is dropped. dDatSet still points at the loaded DataSet.
            dataSet_ws = Nothing
            oleRedData = Nothing
            odbRedData = Nothing
        End Try

    End Function

    ' *********************************************************************************************
    ' ***   Public Function ChkOdbcCon() As Boolean
    ' ***
    ' ***   機能        : 指定接続状態をチェックする処理
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   ChkOdbcCon  : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Public Function ChkOdbcCon() As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim sConStr As String = ""
        ' Opens a new ODBC connection with the string for the current mode, whatever that mode is,
        ' and reports its state in sErrMess. When the connection is open, it also fills g_tblInfo
        ' with the list of tables. The result stays False unless the state is Open.
        Dim bRet As Boolean = False

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            sConStr = GetConStr(iConMode)

            'Creation Instance
            Dim myOdbcConeciton As New OdbcConnection
            'Parameter to Specify
            myOdbcConeciton.ConnectionString = sConStr   'Specify a channel name
            ' A failed Open raises instead of leaving a Closed state. Such a failure is reported
            ' by the outer Catch with False.
            myOdbcConeciton.Open()                       'Open the connection

            Select Case myOdbcConeciton.State
                Case ConnectionState.Closed
                    sErrMess = "接続に失敗しました。/接続エラー"

                Case ConnectionState.Broken
                    sErrMess = "接続に失敗しました。/クローズ状態"

                Case ConnectionState.Open
                    ' The message names the DSN, then what the driver reports as database, data
                    ' source and timeout.
                    sErrMess = ""
                    sErrMess = sErrMess & Chr(34) & sConDsnm & Chr(34) & "に接続しました。" & vbCrLf
                    sErrMess = sErrMess & " /" & "DataBase=[" & myOdbcConeciton.Database & "]" & vbCrLf
                    sErrMess = sErrMess & " /" & "DataSource=[" & myOdbcConeciton.DataSource & "]" & vbCrLf
                    sErrMess = sErrMess & " /" & "TimeOut=[" & CStr(myOdbcConeciton.ConnectionTimeout) & "]" & vbCrLf
                    bRet = True

                Case Else
                    sErrMess = "接続に失敗しました。/例外エラー"

            End Select

            If bRet = True Then
                Dim objTblList As New DataTable
                Try
                    ' The ODBC Tables collection has TABLE_SCHEM, TABLE_NAME and TABLE_TYPE
                    ' columns, which GetTblInfo reads by name.
                    objTblList = myOdbcConeciton.GetSchema("Tables")
                Catch
                    ' GetSchema の無い ODBC (Mono) では、同じ一覧を INFORMATION_SCHEMA から読む
                    Dim objTblCmd As New OdbcCommand("SELECT TABLE_SCHEMA AS TABLE_SCHEM, TABLE_NAME, TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA NOT IN (?, ?) ORDER BY 1, 2", myOdbcConeciton)
                    ' ODBC binds parameters by position to the ? markers, so the names given here
                    ' play no part. The two values are the schemas left out of the list. The alias
                    ' TABLE_SCHEM gives GetTblInfo the same column names as the GetSchema result.
                    ' If this query also fails, the error reaches the outer Catch and the result
                    ' is False.
                    objTblCmd.Parameters.AddWithValue("@SYS1", "information_schema")
                    objTblCmd.Parameters.AddWithValue("@SYS2", "pg_catalog")
                    Call New OdbcDataAdapter(objTblCmd).Fill(objTblList)
                End Try
                ' The return value depends only on the connection state. The outcome of GetTblInfo
                ' does not change it.
                GetTblInfo(objTblList)
            End If
            myOdbcConeciton.Close()

            ChkOdbcCon = bRet

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            'エラーが発生したときの処理
            sErrMess = "clsConData.ChkOdbcCon() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
             & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
        End Try

    End Function

    ' *********************************************************************************************
    ' ***   Private Sub ClrTblInfo()
    ' ***
    ' ***   機能        : 内部変数の初期設定処理
    ' ***
    ' ***   引き数      : テーブル数
    ' *********************************************************************************************
    Private Sub ClrTblInfo(Optional ByVal h_iTblCnt As Integer = 0)

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        ' 内部変数の宣言
        ReDim g_tblInfo(h_iTblCnt)

    End Sub


    ' *********************************************************************************************
    ' ***   Private Sub ClrFldInfo()
    ' ***
    ' ***   機能        : 内部変数の初期設定処理
    ' ***
    ' ***   引き数      : フィールド数
    ' *********************************************************************************************
    Private Sub ClrFldInfo(Optional ByVal h_iFldCnt As Integer = 0)

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        ReDim g_fldInfo(h_iFldCnt)
        ' Slot 0 is the running total that GetFldInfoTbl adds into, so it must start at 0. ReDim
        ' without Preserve has already cleared every slot, and ClrFldInfo(3), for example, gives
        ' slots 0 to 3.
        g_fldInfo(0).g_iFldSize = 0

    End Sub


    ' *********************************************************************************************
    ' ***   Private Function GetTblInfo() As Boolean
    ' ***
    ' ***   機能        : リポジトリ(テーブル情報テーブル)からの情報を取得する。
    ' ***
    ' ***   引き数      : テーブル情報テーブル
    ' ***   戻り値      :
    ' ***
    ' ***   GetTblInfo   : TRUE 正常
    ' ***                  FALSE 異常
    ' *********************************************************************************************
    Private Function GetTblInfo(ByVal h_objTbl As DataTable) As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        ' Fills g_tblInfo(1..n) from a table list with one row per table, and slot 0 stays empty.
        ' A missing column makes the Catch return False without a message, leaving the rows read
        ' so far in place.
        Dim iCtr As Integer
        Dim exWork As Exception

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            ' ******************************************************************************
            ' ***   内部変数の初期設定
            ' ***   ***
            ClrTblInfo(h_objTbl.Rows.Count)

            ' **********************************************************************
            ' 取得した各項目のデータセットから情報を読み出す。
            For iCtr = 1 To h_objTbl.Rows.Count
                ' Row iCtr - 1 of the list goes into slot iCtr, which keeps slot 0 free. For
                ' example, three rows fill slots 1 to 3 of an array sized 0 to 3. A DBNull value,
                ' such as a missing schema name, becomes an empty string through ToString.
                g_tblInfo(iCtr).g_sTblSche = h_objTbl.Rows(iCtr - 1).Item("TABLE_SCHEM").ToString
                g_tblInfo(iCtr).g_sTblName = h_objTbl.Rows(iCtr - 1).Item("TABLE_NAME").ToString
                g_tblInfo(iCtr).g_sTblType = h_objTbl.Rows(iCtr - 1).Item("TABLE_TYPE").ToString
            Next iCtr

            ' ******************************************************************************
            ' ***   GetTblInfo正常終了
            ' ******************************************************************************
            GetTblInfo = True

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch exWork

            Exit Function

        Finally
            ' ***   ***
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Private Function GetFldInfoTbl() As Boolean
    ' ***
    ' ***   機能        : リポジトリ(テーブル情報テーブル)からの情報を取得する。
    ' ***
    ' ***   引き数      : スキーマテーブル
    ' ***   戻り値      :
    ' ***
    ' ***   GetFldInfo   : TRUE 正常
    ' ***                  FALSE 異常
    ' *********************************************************************************************
    Private Function GetFldInfoTbl(ByVal h_objTbl As DataTable) As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        ' Fills g_fldInfo(1..n) from a reader's schema table, which has one row per result column,
        ' and adds ColumnSize and NumericPrecision into slot 0.
        Dim iCtr As Integer
        Dim exWork As Exception

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            ' ******************************************************************************
            ' ***   内部変数の初期設定
            ' ***   ***
            ClrFldInfo(h_objTbl.Rows.Count)

            ' **********************************************************************
            ' 取得した各項目のデータセットから情報を読み出す。
            For iCtr = 1 To h_objTbl.Rows.Count
                g_fldInfo(iCtr).g_sFldName = h_objTbl.Rows(iCtr - 1).Item("ColumnName").ToString
                g_fldInfo(iCtr).g_sFldType = h_objTbl.Rows(iCtr - 1).Item("DataType").ToString

                ' DataType holds a System.Type, so the text compared is its full name, such as
                ' System.String or System.Int32. '9' marks the numeric names listed, 'X' the
                ' character ones and '?' the rest.
                Select Case h_objTbl.Rows(iCtr - 1).Item("DataType").ToString.ToUpper
                    Case "SYSTEM.DECIMAL", "SYSTEM.INTEGER", "SYSTEM.FLOAT", "SYSTEM.LONG", "SYSTEM.SHORT", "SYSTEM.NUMBER",
                         "SYSTEM.BYTE", "SYSTEM.INT16", "SYSTEM.INT32", "SYSTEM.INT64", "SYSTEM.SINGLE", "SYSTEM.DOUBLE"
                        g_fldInfo(iCtr).g_sFldTypX = "9"
                    Case "SYSTEM.STRING", "SYSTEM.CHAR"
                        g_fldInfo(iCtr).g_sFldTypX = "X"
                    Case Else
                        g_fldInfo(iCtr).g_sFldTypX = "?"
                End Select

                ' Val reads the leading number of the text, so a DBNull, whose ToString is empty,
                ' becomes 0.
                g_fldInfo(iCtr).g_iFldSize = Val(h_objTbl.Rows(iCtr - 1).Item("ColumnSize").ToString)
                g_fldInfo(iCtr).g_iFldSizN = Val(h_objTbl.Rows(iCtr - 1).Item("NumericPrecision").ToString)
                g_fldInfo(iCtr).g_iFldUniq = Val(h_objTbl.Rows(iCtr - 1).Item("IsUnique"))
                g_fldInfo(iCtr).g_iFldPkey = Val(h_objTbl.Rows(iCtr - 1).Item("IsKey"))
                g_fldInfo(iCtr).g_sFldPovi = h_objTbl.Rows(iCtr - 1).Item("ProviderType").ToString
                g_fldInfo(iCtr).g_sFldTble = h_objTbl.Rows(iCtr - 1).Item("BaseTableName").ToString

                ' ********************************************************************
                ' レコードサイズの算出
                g_fldInfo(0).g_iFldSize = g_fldInfo(0).g_iFldSize + Val(h_objTbl.Rows(iCtr - 1).Item("ColumnSize").ToString)
                ' For example, two columns with ColumnSize 10 and 4 and NumericPrecision 0 and 10
                ' leave slot 0 at 14 and 10.
                g_fldInfo(0).g_iFldSizN = g_fldInfo(0).g_iFldSizN + Val(h_objTbl.Rows(iCtr - 1).Item("NumericPrecision").ToString)
            Next iCtr

            ' ******************************************************************************
            ' ***   GetFldInfo正常終了
            ' ******************************************************************************
            GetFldInfoTbl = True

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch exWork

            ' A missing schema column raises, and the function returns False with no message.
            ' Entries filled before the error stay in place.
            Exit Function

        Finally
            ' ***   ***
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Private Function GetFldInfoSpc() As Boolean
    ' ***
    ' ***   機能        : データセットの情報によってフィールド情報テーブル内の情報を初期化する。
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   GetFldInfo   : TRUE 正常
    ' ***                  FALSE 異常
    ' *********************************************************************************************
    Private Function GetFldInfoSpc() As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim iCtr As Integer = 0
        ' Tables(0) is read before the Try, so calling this without a loaded DataSet raises to the
        ' caller instead of returning False. GetDataSet calls it only after setting dDatSet.
        Dim iCtx As Integer = dDatSet.Tables(0).Columns.Count

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try

            ' ******************************************************************************
            ' ***   内部変数の初期設定
            ' ***   ***
            ReDim g_fldInfo(iCtx)

            ' **********************************************************************
            ' 取得した各項目のデータセットから情報を読み出す。
            For iCtr = 1 To iCtx
                g_fldInfo(iCtr).g_sFldName = dDatSet.Tables(0).Columns(iCtr - 1).ColumnName
                g_fldInfo(iCtr).g_iFldSize = 0
                g_fldInfo(iCtr).g_iFldSizN = 0
                ' Every column is recorded as 'string' with size 0, so the test below always gives
                ' 'X' and the slot-0 totals stay 0. The message then reports 0 bytes per record.
                g_fldInfo(iCtr).g_sFldType = "string"
                Select Case g_fldInfo(iCtr).g_sFldType.ToUpper
                    Case "DECIMAL", "INTEGER", "FLOAT", "LONG", "SHORT", "NUMBER"
                        g_fldInfo(iCtr).g_sFldTypX = "9"
                    Case "STRING", "CHAR"
                        g_fldInfo(iCtr).g_sFldTypX = "X"
                    Case Else
                        g_fldInfo(iCtr).g_sFldTypX = "?"
                End Select

                g_fldInfo(0).g_iFldSize = g_fldInfo(0).g_iFldSize + g_fldInfo(iCtr).g_iFldSize
                g_fldInfo(0).g_iFldSizN = g_fldInfo(0).g_iFldSizN + g_fldInfo(iCtr).g_iFldSizN
                ' The table name is the data file's name, and the provider text is the label for
                ' the current mode.
                g_fldInfo(iCtr).g_sFldTble = clsCmnFile.CnvFNFileName(sDatFile, False)
                g_fldInfo(iCtr).g_sFldPovi = GetDriverName(iConMode)
            Next iCtr

            sErrMess = "フィールド情報を初期化しました。" & " (" & CStr(g_fldInfo(0).g_iFldSize) & "ﾊﾞｲﾄ/ﾚｺｰﾄﾞ)"

            ' ******************************************************************************
            ' ***   GetFldInfo正常終了
            ' ******************************************************************************
            GetFldInfoSpc = True

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch exWork As Exception
            sErrMess = "clsConData.GetFldInfoSpc() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ***   ***
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
        End Try

    End Function


    ' *********************************************************************************************
    ' ***   #Private Function GetFldInfoIni(ByVal h_Cmd As OleDb.OleDbCommand, h_sIniFile As String) As Boolean
    ' ***
    ' ***   機能        : スキーマファイルの情報によってフィールド情報テーブル内の情報を初期化する。
    ' ***
    ' ***   引き数      : トランザクション接続
    ' ***                 スキーマファイル名称
    ' ***   戻り値      :
    ' ***
    ' ***   GetFldInfo   : TRUE 正常
    ' ***                  FALSE 異常
    ' *********************************************************************************************
    Private Function GetFldInfoIni(ByVal h_oleCmd As OleDb.OleDbCommand, _
                                   ByVal h_sIniFile As String) As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim sLine As String = ""
        Dim sSplt() As String
        Dim sWork As String
        Dim iSubCtr As Integer

        Dim iCtr As Integer = 0
        ' Same precondition as GetFldInfoSpc: dDatSet must already hold a first table, because the
        ' column count is read before the Try.
        Dim iCtx As Integer = dDatSet.Tables(0).Columns.Count

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            ' ******************************************************************************
            ' ***   内部変数の初期設定
            ' ***   ***
            ReDim g_fldInfo(iCtx)

            ' The whole schema file is read at once as shift_jis lines. The path is the one set
            ' through ptySchFile, not the copy in the data folder.
            sSplt = System.IO.File.ReadAllLines(h_sIniFile, System.Text.Encoding.GetEncoding(ECD_STR))

            For iCtr = 1 To iCtx
                ' Each loaded column name, uppercased, is looked up among the lines that contain
                ' both 'Col' and 'Width '. Like is case-sensitive here, because no Option Compare
                ' Text is set.
                sWork = dDatSet.Tables(0).Columns(iCtr - 1).ColumnName.ToUpper
                ' ***   ***
                For iSubCtr = 1 To sSplt.Count
                    sLine = sSplt(iSubCtr - 1)
                    If sLine Like "*Col*" And sLine Like "*Width *" Then
                        ' The column name is the text after '=' in the first space-separated
                        ' token. For example, 'Col2=QTY Integer Width 5' gives QTY, which is
                        ' compared in upper case. If a candidate line's first token has no '=',
                        ' the index fails and the Catch returns False.
                        If sWork = Split(Split(sLine, " ")(0), "=")(1).ToUpper Then
                            Exit For
                        End If
                    End If
                Next

                ' ***   ***
                If iSubCtr > sSplt.Count Then
                    ' When a For loop runs to its end, its counter is one past the last value. So
                    ' iSubCtr above sSplt.Count means no schema line matched, and the column keeps
                    ' its uppercased name, size 0 and type '?'.
                    g_fldInfo(iCtr).g_sFldName = sWork
                    g_fldInfo(iCtr).g_iFldSize = 0
                    g_fldInfo(iCtr).g_iFldSizN = 0
                    g_fldInfo(iCtr).g_sFldType = "?"

                    Select Case g_fldInfo(iCtr).g_sFldType.ToUpper
                        Case "DECIMAL", "INTEGER", "FLOAT", "LONG", "SHORT", "NUMBER"
                            g_fldInfo(iCtr).g_sFldTypX = "9"
                        Case "STRING", "CHAR"
                            g_fldInfo(iCtr).g_sFldTypX = "X"
                        Case Else
                            g_fldInfo(iCtr).g_sFldTypX = "?"
                    End Select

                    g_fldInfo(0).g_iFldSize = g_fldInfo(0).g_iFldSize + g_fldInfo(iCtr).g_iFldSize
                    g_fldInfo(0).g_iFldSizN = g_fldInfo(0).g_iFldSizN + g_fldInfo(iCtr).g_iFldSizN
                    g_fldInfo(iCtr).g_sFldTble = clsCmnFile.CnvFNFileName(sDatFile, False)
                    g_fldInfo(iCtr).g_sFldPovi = GetDriverName(iConMode)

                Else
                    ' Continuing the example, the name is QTY as written in the file, and the
                    ' width is 5, taken from the text after 'Width '. CInt needs the rest of the
                    ' line to be only the number, so trailing text raises and the Catch returns
                    ' False.
                    g_fldInfo(iCtr).g_sFldName = Split(Split(sLine, " ")(0), "=")(1)
                    g_fldInfo(iCtr).g_iFldSize = CInt(Mid(sLine, InStr(sLine, "Width ") + "Width ".Length))
                    ' The width goes into both size fields, so both slot-0 totals grow by the same
                    ' amount.
                    g_fldInfo(iCtr).g_iFldSizN = CInt(Mid(sLine, InStr(sLine, "Width ") + "Width ".Length))
                    g_fldInfo(iCtr).g_sFldType = Split(sLine, " ")(1)

                    Select Case g_fldInfo(iCtr).g_sFldType.ToUpper
                        Case "DECIMAL", "INTEGER", "FLOAT", "LONG", "SHORT", "NUMBER"
                            g_fldInfo(iCtr).g_sFldTypX = "9"
                            ' Numeric type names become 'int' with class '9', and character names
                            ' become 'string' with 'X'. Any other name becomes 'string' with '?'.
                            ' Integer in the example gives '9' and 'int'.
                            g_fldInfo(iCtr).g_sFldType = "int"
                        Case "STRING", "CHAR"
                            g_fldInfo(iCtr).g_sFldTypX = "X"
                            g_fldInfo(iCtr).g_sFldType = "string"
                        Case Else
                            g_fldInfo(iCtr).g_sFldTypX = "?"
                            g_fldInfo(iCtr).g_sFldType = "string"
                    End Select

                    ' For example, widths 10 and 5 give a record size of 15 in slot 0, which the
                    ' message below reports.
                    g_fldInfo(0).g_iFldSize = g_fldInfo(0).g_iFldSize + g_fldInfo(iCtr).g_iFldSize
                    g_fldInfo(0).g_iFldSizN = g_fldInfo(0).g_iFldSizN + g_fldInfo(iCtr).g_iFldSizN
                    g_fldInfo(iCtr).g_sFldTble = clsCmnFile.CnvFNFileName(sDatFile, False)
                    g_fldInfo(iCtr).g_sFldPovi = GetDriverName(iConMode)
                End If
            Next iCtr

            sErrMess = "フィールド情報を取得しました。" & " (" & CStr(g_fldInfo(0).g_iFldSize) & "ﾊﾞｲﾄ/ﾚｺｰﾄﾞ)"

            ' ******************************************************************************
            ' ***   GetFldInfo正常終了
            ' ******************************************************************************
            GetFldInfoIni = True

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            sErrMess = "clsConData.GetFldInfoIni() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ***   ***
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
            sSplt = Nothing

        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Public Function ExeOdbcCmd() As Boolean
    ' ***
    ' ***   機能        : 指定接続状態でのコマンドを実行する処理
    ' ***
    ' ***   引き数      :
    ' ***   戻り値      :
    ' ***
    ' ***   ExeOdbcCmd  : TRUE 正常
    ' ***                 FALSE 異常
    ' *********************************************************************************************
    Public Function ExeOdbcCmd() As Boolean

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim sConStr As String = ""
        ' Runs sSqlCommand once on a new ODBC connection built for the current mode, and stores
        ' the returned count in iRecCnt. iRecCnt is zeroed first, so a failure leaves it at 0.
        Dim odbConData As New OdbcConnection
        Dim DbCommand As New OdbcCommand

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            '*** 
            iRecCnt = 0

            ' ***   ***
            sConStr = GetConStr(iConMode)

            '
            'Parameter to Specify
            odbConData.ConnectionString = sConStr   'Specify a channel name
            odbConData.Open()                       'Open the connection


            Select Case odbConData.State
                Case ConnectionState.Closed
                    sErrMess = "接続に失敗しました。/接続エラー"
                    ' A state other than Open returns False, and Finally still disposes the
                    ' command and the connection.
                    Exit Function

                Case ConnectionState.Broken
                    sErrMess = "接続に失敗しました。/クローズ状態"
                    Exit Function

                Case ConnectionState.Open
                    sErrMess = "接続しました。/" & sConDsnm

                Case Else
                    sErrMess = "接続に失敗しました。/例外エラー"
                    Exit Function
            End Select

            ' *********************************************************************
            ' コマンドを実行する
            '
            'Specify the connection
            DbCommand.Connection = odbConData
            'Specify the commandtype
            DbCommand.CommandType = CommandType.Text
            'Specify the code
            DbCommand.CommandText = sSqlCommand
            'Execute
            iRecCnt = DbCommand.ExecuteNonQuery()
            'Close
            DbCommand.Dispose()
            odbConData.Close()
            odbConData.Dispose()

            ExeOdbcCmd = True

            ' ExecuteNonQuery returns -1 for statements other than INSERT, UPDATE and DELETE, so a
            ' SELECT reports -1 here.
            sErrMess = iRecCnt & "件のデータが処理されました。"

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            'エラーが発生したときの処理
            sErrMess = "clsConData.ExeOdbcCmd() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
             & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************
            DbCommand.Dispose()
            odbConData.Dispose()

        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Private Function GetDriverNo() As Integer
    ' ***
    ' ***   機能        : ドライバーNo.の推定処理
    ' ***
    ' ***   引き数      : ドライバー名称
    ' ***   戻り値      : ドライバーNo.
    ' *********************************************************************************************
    Private Function GetDriverNo(ByVal h_sDriver As String) As Integer

        ' ******************************************************************************
        ' ***   変数定義
        ' ******************************************************************************
        Dim GetDriverNo_No As Integer

        ' ******************************************************************************
        ' ***   初期設定
        ' ******************************************************************************
        GetDriverNo = False

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            '
            If h_sDriver.ToUpper Like "(対象外とする)" Then
                ' Maps a driver name to a mode code. The name is uppercased and matched with Like
                ' against uppercase patterns, which makes the test case-insensitive. The first
                ' pattern that matches wins, so a name containing both TEXT and EXCEL gives 120.
                ' Patterns without a wildcard match only that exact text.
                GetDriverNo_No = 110

            ElseIf h_sDriver.ToUpper Like "*TEXT*" Then
                GetDriverNo_No = 120

            ElseIf h_sDriver.ToUpper Like "*EXCEL*" Then
                GetDriverNo_No = 130

            ElseIf h_sDriver.ToUpper Like "*XML*" Then
                GetDriverNo_No = 140

            ElseIf h_sDriver.ToUpper Like "*ACCESS*" Then
                GetDriverNo_No = 150

            ElseIf h_sDriver.ToUpper Like "*MAPILEVEL*" Then
                GetDriverNo_No = 160

            ElseIf h_sDriver.ToUpper Like "*HTML*" Then
                GetDriverNo_No = 170

            ElseIf h_sDriver.ToUpper Like "(対象外とする)" Then
                GetDriverNo_No = 210

            ElseIf h_sDriver.ToUpper Like "*SQL SERVER*" Then
                GetDriverNo_No = 220

            ElseIf h_sDriver.ToUpper Like "*ORACLE*" Then
                GetDriverNo_No = 230

            ElseIf h_sDriver.ToUpper Like "*IBMDADB2*" Then
                GetDriverNo_No = 240

            ElseIf h_sDriver.ToUpper Like "*POSTGRESQL*" Then
                GetDriverNo_No = 250

            ElseIf h_sDriver.ToUpper Like "*MYSQL*" Then
                GetDriverNo_No = 260

            ElseIf h_sDriver.ToUpper Like "*SYMFOWARE*" Then
                GetDriverNo_No = 270

            Else
                ' When nothing matches, the result is 0, the default of GetDriverNo_No, and the
                ' driver name goes into sErrMess.
                sErrMess = "ODBCドライバの判定に失敗しました /" & h_sDriver
            End If

            Return GetDriverNo_No

            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            'エラーが発生したときの処理
            sErrMess = "clsConData.GetDriverNo() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

            Exit Function

        Finally
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************

        End Try

    End Function

    ' *********************************************************************************************
    ' ***   #Private Function GetDriverName() As String
    ' ***
    ' ***   機能        : ドライバー名の推定処理
    ' ***
    ' ***   引き数      : ドライバーNo.
    ' ***   戻り値      : ドライバー名称.
    ' *********************************************************************************************
    Private Function GetDriverName(ByVal h_iDriver As Integer) As String

        ' ******************************************************************************
        ' ***   処理
        ' ******************************************************************************
        Try
            ' Gives the label stored in g_sFldPovi for the file modes. These texts are close to
            ' the sConFile labels from GetConStr but not always equal: mode 111 reads (+改行) here
            ' and (+Lf) there, and the header modes use ﾍｯﾀﾞ here where GetConStr uses Hed.
            Select Case h_iDriver
                'メディアがTSV
                Case 110
                    GetDriverName = "TSVﾃﾞｰﾀ"

                    'メディアがTSV_+LF
                Case 111
                    GetDriverName = "TSVﾃﾞｰﾀ(+改行)"

                    'メディアがCSV_-FNTYP
                Case 120
                    GetDriverName = "CSVﾃﾞｰﾀ"

                    'メディアがCSV_+FNTYP
                Case 121
                    GetDriverName = "CSVﾃﾞｰﾀ(+ﾍｯﾀﾞ)"

                    'メディアがXLS_-FNTYP
                Case 130
                    GetDriverName = "XLSﾃﾞｰﾀ"

                    'メディアがXLS_+FNTYP
                Case 131
                    GetDriverName = "XLSﾃﾞｰﾀ(+ﾍｯﾀﾞ)"

                    'メディアがXML_-FNTYP
                Case 140
                    GetDriverName = "XMLﾃﾞｰﾀ"

                    'メディアがXML_+Enc
                Case 141
                    GetDriverName = "XMLﾃﾞｰﾀ(+Enc)"

                    'メディアがMDB
                Case 150
                    GetDriverName = "MDBﾃﾞｰﾀ"

                    'メディアがLOK
                Case 160
                    GetDriverName = "LOKﾃﾞｰﾀ"

                    'メディアがHTM_-FNTYP
                Case 170
                    GetDriverName = "HTMﾃﾞｰﾀ"

                    'メディアがHTM_+FNTYP
                Case 171
                    GetDriverName = "HTMﾃﾞｰﾀ(+ﾍｯﾀﾞ)"

                    'メディアがODBC
                Case 210
                    GetDriverName = "ODBCﾃﾞｰﾀ"

                    'メディアがSQL-SVR_2008 
                Case 220
                    GetDriverName = "SQLServer"

                    'メディアがO/R_11g
                Case 230
                    GetDriverName = "Oracle"

                    'メディアがDB/2
                Case 240
                    GetDriverName = "DB2"

                    'メディアがPstgreSQL
                Case 250
                    GetDriverName = "PostgreSQL"

                    'メディアがMySQL
                Case 260
                    GetDriverName = "MySQL"

                    'メディアがSymfoware
                Case 270
                    GetDriverName = "Symfoware"

                ' An unknown code gives an empty string.
                Case Else
                    GetDriverName = ""
            End Select

            Exit Function
            ' ******************************************************************************
            ' ***   エラー処理
            ' ******************************************************************************
        Catch
            'エラーが発生したときの処理
            sErrMess = "clsConData.GetDriverName() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
          & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source
            GetDriverName = ""

            Exit Function

        Finally
            ' ******************************************************************************
            ' ***   終了処理
            ' ******************************************************************************

        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Public Function GetSQLModeNo() As Short
    ' ***
    ' ***   機能        : SQL構文保持文字列を分析し、SQLモードを指定する処理
    ' ***
    ' ***   引き数      : SQL構文保持文字列
    ' ***   戻り値      : SQLモードNo.
    ' ***
    ' ***   GetSQLModeNo  : 1 選択
    ' ***                   2 追加
    ' ***                   3 修正
    ' ***                   4 削除
    ' ***                   9 無効
    ' *********************************************************************************************
    Public Function GetSQLModeNo(ByVal h_sSQL As String) As Short

        ' Looks for SELECT, INSERT, UPDATE and DELETE anywhere in the uppercased text, including
        ' inside names or literals, and keeps whichever starts earliest. lLen starts at 99999 and
        ' shrinks to the best position found, so each later keyword must start before it.
        ' Example: in 'INSERT INTO t SELECT * FROM s', SELECT at 15 sets mode 1, then INSERT at 1
        ' is earlier and sets mode 2. When none is found, lLen stays 99999 and the result is 9,
        ' which GetSQLModeName maps to its generic name.
        Dim GetSQLModeNo_No As Short
        '
        Dim lLen As Integer = 99999
        ' InStr returns a 1-based position, or 0 when the keyword is absent, which is why each
        ' test below requires a value above 0.
        Dim lCtr1 As Integer = InStr(StrConv(h_sSQL, VbStrConv.Uppercase), SQL_CMD_01)
        Dim lCtr2 As Integer = InStr(StrConv(h_sSQL, VbStrConv.Uppercase), SQL_CMD_02)
        Dim lCtr3 As Integer = InStr(StrConv(h_sSQL, VbStrConv.Uppercase), SQL_CMD_03)
        Dim lCtr4 As Integer = InStr(StrConv(h_sSQL, VbStrConv.Uppercase), SQL_CMD_04)
        '*** 最初に現れるコマンドを採用する

        If (lCtr1 > 0 And lCtr1 < lLen) Then
            lLen = lCtr1
            GetSQLModeNo_No = 1
        End If
        If (lCtr2 > 0 And lCtr2 < lLen) Then
            lLen = lCtr2
            GetSQLModeNo_No = 2
        End If
        If (lCtr3 > 0 And lCtr3 < lLen) Then
            lLen = lCtr3
            GetSQLModeNo_No = 3
        End If
        If (lCtr4 > 0 And lCtr4 < lLen) Then
            lLen = lCtr4
            GetSQLModeNo_No = 4
        End If
        '*** valid or invalid
        If lLen = 99999 Then
            GetSQLModeNo_No = 9
        End If

        '
        GetSQLModeNo = GetSQLModeNo_No
    End Function


    ' *********************************************************************************************
    ' ***   Public Function GetSQLModeName() As String
    ' ***
    ' ***   機能        : SQLモードNo.に対応する名称を返す処理
    ' ***
    ' ***   引き数      : SQLモードNo.
    ' ***   戻り値      : SQLモード名称.
    ' ***
    ' ***   GetSQLModeNo  : 1 選択
    ' ***                   2 追加
    ' ***                   3 修正
    ' ***                   4 削除
    ' ***                   9 無効
    ' *********************************************************************************************
    Public Function GetSQLModeName(ByVal h_iSQLMode As Short) As String

        Dim GetSQLModeName_Nam As String

        ' Codes 1 to 4 map to the select, insert, update and delete labels. Code 9 and any other
        ' value fall to the generic label.
        Select Case h_iSQLMode
            Case 1
                GetSQLModeName_Nam = "選択"
            Case 2
                GetSQLModeName_Nam = "追加"
            Case 3
                GetSQLModeName_Nam = "更新"
            Case 4
                GetSQLModeName_Nam = "削除"
            Case Else
                GetSQLModeName_Nam = "処理"
        End Select

        GetSQLModeName = GetSQLModeName_Nam
    End Function


    ' *************************************************************
    '       機能 : schema.iniの項目を確認する
    '       引数 : 拡張子
    '    戻り値 : 登録済みならTRUE
    ' *************************************************************
    Private Function ChkSchemaReg(ByVal h_sExt As String) As Boolean

        ' Reads the Jet text engine's DisabledExtensions value under HKEY_LOCAL_MACHINE.
        ' OpenSubKey returns Nothing when the key does not exist, and the GetValue call then
        ' raises to the caller, because these registry helpers have no error handling.
        Dim regKEY As RegistryKey = Registry.LocalMachine
        Dim regVAL As String = ""

        regKEY = regKEY.OpenSubKey(sKeyName)
        regVAL = regKEY.GetValue(sValueName)

        ' Commas become spaces and the text is uppercased, then the extension is searched for as a
        ' substring. For example, 'txt,csv' becomes 'TXT CSV', where 'csv' is found. A substring
        ' search also finds 'htm' in a list that holds only 'html'.
        regVAL = Replace(regVAL, ",", " ").ToUpper

        If regVAL Like "*" & h_sExt.ToUpper & "*" Then
            ChkSchemaReg = True
        End If

        ' When the text is not found, the result stays False, its default.
        regKEY.Close()

    End Function


    ' *************************************************************
    '       機能 : schema.iniの項目を取得する
    '       引数 : 取得した値
    '    戻り値 : 常にTRUE
    ' *************************************************************
    Private Function GetSchemaReg(ByRef h_sExt As String) As Boolean

        Dim regKEY As RegistryKey = Registry.LocalMachine
        Dim regVAL As String = ""

        regKEY = regKEY.OpenSubKey(sKeyName)
        regVAL = regKEY.GetValue(sValueName)

        ' The raw value goes back through the ByRef argument. Once the read succeeds, the function
        ' result is True.
        h_sExt = regVAL
        GetSchemaReg = True

        regKEY.Close()

    End Function


    ' *************************************************************
    '       機能 : schema.iniの項目を更新する
    '       引数 : 拡張子
    '    戻り値 : 常にTRUE
    ' *************************************************************
    Private Function UpdSchemaReg(ByVal h_sExt As String) As Boolean

        Dim regKEY As RegistryKey = Registry.LocalMachine
        Dim regVAL As String = ""

        ' Passing True requests write access, which under HKEY_LOCAL_MACHINE needs rights the
        ' process may not have. A refused open raises to the caller.
        regKEY = regKEY.OpenSubKey(sKeyName, True)
        regVAL = regKEY.GetValue(sValueName)

        ' The extension is added in lower case after a comma, with no duplicate check. For
        ' example, 'txt,csv' and 'DAT' give 'txt,csv,dat', and a second call with the same value
        ' adds it again.
        regVAL = regVAL & "," & h_sExt.ToLower
        regKEY.SetValue(sValueName, regVAL)

        regKEY.Close()

        UpdSchemaReg = True

    End Function


    ' *************************************************************
    '       機能 : schema.iniの項目を初期化する
    '       引数 : 特になし
    '    戻り値 : 常にTRUE
    ' *************************************************************
    Private Function DefSchemaReg() As Boolean

        Dim regKEY As RegistryKey = Registry.LocalMachine
        ' Writes a fixed default list, replacing any extensions added since.
        Dim regVAL As String = "!txt,csv,tab,asc,tmp,htm,html"

        regKEY = regKEY.OpenSubKey(sKeyName, True)
        regKEY.SetValue(sValueName, regVAL)

        regKEY.Close()

        DefSchemaReg = True

    End Function


    ' *************************************************************
    '       機能 : schema.iniの項目を更新する
    '       引数 : 拡張子
    '    戻り値 : 常にTRUE
    ' *************************************************************
    Private Function UpdSchemaReg2(ByVal h_sExt As String)

        ' Rewrites the value through the Win32 API instead of RegistryKey. The list starts from
        ' supportExtentionName, not from the value currently in the registry.
        Dim RetVal As Long, hKey As Long

        ' レジストリ キーを開く
        RetVal = RegOpenKeyEx(HKEY_LOCAL_MACHINE, sKeyName, 0, KEY_SET_VALUE, hKey)
        ' 設定値を書く
        Dim myVal As String
        ' A null character ends the string and is counted in the length passed, because REG_SZ
        ' data carries its terminator.
        myVal = supportExtentionName & "," & h_sExt & vbNullChar
        RetVal = RegSetValueEx(hKey, sValueName, 0, REG_SZ, myVal, Len(myVal))
        ' レジストリ キーを閉じる
        RegCloseKey(hKey)

        UpdSchemaReg2 = True

    End Function


    ''' <summary>
    ''' Copies h_sFmFile to h_sToFile in chunks of h_iBfSize bytes and writes CR LF after each
    ''' chunk, which turns fixed-length records into lines. For example, size 10 and a 25-byte file
    ''' give chunks of 10, 10 and 5, so the output is 33 bytes, because the short last chunk also
    ''' gets a CR LF. A size of 0 reads nothing and produces an empty file.
    ''' </summary>
    Public Function CnvFileData(ByVal h_sFmFile As String, _
                                ByVal h_sToFile As String, _
                                ByVal h_iBfSize As Integer, _
                       Optional ByRef h_sMess As String = "") As Boolean
        Dim stFrom As FileStream = Nothing
        Dim stToFile As FileStream = Nothing

        Try
            ' The buffers are declared with upper bound h_iBfSize, one byte more than each read
            ' uses. addd is never filled. On a read error its bytes take the place of the block
            ' that could not be read.
            Dim work(h_iBfSize) As Byte
            Dim addd(h_iBfSize) As Byte
            ' addc holds CR and LF, and only its first two bytes are written.
            Dim addc(2) As Byte
            Dim codelen As Integer

            ' ファイルを開く
            stFrom = New FileStream(h_sFmFile, FileMode.Open, FileAccess.Read)
            ' FileMode.Create replaces an existing copy, so each conversion starts from an empty
            ' target.
            stToFile = New FileStream(h_sToFile, FileMode.Create, FileAccess.Write)

            ' メッセージを空にする
            h_sMess = ""

            ' 追加する改行コードをセットする (CR = 13 0D / LF = 10 0A)
            addc(0) = CByte(13) : addc(1) = CByte(10) : addc(2) = CByte(0)

            Do

                Try
                    ' FromFileからデータ読み込む
                    codelen = stFrom.Read(work, 0, h_iBfSize)
                Catch
                    ' ***   ***
                    h_sMess = h_sMess & "改行コードの挿入に失敗しました。WAR:CnvInsCrlf() /read error at " & CStr(stFrom.Position) & vbCrLf
                    ' On a read error, the same warning goes into both h_sMess and sErrMess. The
                    ' position then moves ahead by up to one record, and a block of that length
                    ' from addd is written with no CR LF after it. The loop then tries the next
                    ' block.
                    sErrMess = sErrMess & "改行コードの挿入に失敗しました。WAR:CnvInsCrlf() /read error at " & CStr(stFrom.Position) & vbCrLf

                    'FromFileからデータ読み込めない場合  "CR ,LF , EOF等"
                    If stFrom.Length - stFrom.Position < h_iBfSize Then

                        'データの残り部分がバッファのサイズより少ないとき
                        codelen = CInt(stFrom.Length - stFrom.Position)
                    Else

                        'データの残り部分がバッファのサイズより多いとき
                        codelen = h_iBfSize
                    End If

                    'FromFileの残りエリアをスキップしてください
                    stFrom.Seek(codelen, SeekOrigin.Current)

                    ' ToFileにデータを書き込んでください
                    stToFile.Write(addd, 0, codelen)

                    Continue Do
                End Try

                'データ読み込み時に"EOF"の処理
                If codelen = 0 Then Exit Do

                ' ToFileにデータを書き込んでください
                stToFile.Write(work, 0, codelen)

                ' ToFileにcrlfを書き込んでください
                stToFile.Write(addc, 0, 2)
            Loop

            'FromFileとToFileを閉じてください
            stFrom.Close()
            stToFile.Close()

            ' ***   ***
            stFrom.Dispose()
            stToFile.Dispose()

            stFrom = Nothing
            stToFile = Nothing

            ' h_sMess ends up holding any read warnings followed by a completion note.
            h_sMess = h_sMess & "改行コードの挿入が完了しました。END:CnvInsCrlf() " & vbCrLf

            ' ***   ***
            CnvFileData = True

            Exit Function

        Catch
            ' ***   ***
            sErrMess = "clsConData.CnvInsCrlf() でエラーが発生しました。" & vbCrLf & _
                    (Err.Description) & vbCrLf & vbCrLf & _
                    "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source
            ' On any other failure the function returns False with the reason in sErrMess, and it
            ' closes whichever streams were opened.
            If stFrom IsNot Nothing Then stFrom.Close()
            If stToFile IsNot Nothing Then stToFile.Close()

        Finally
            ' ***   ***
        End Try

    End Function


    ' *********************************************************************************************
    ' ***   Public Function CnvFileName() As String
    ' ***
    ' ***   機能        : CRLF付きのファイル名称を求める
    ' ***
    ' ***   引き数      : CRLF無しファイル名称
    ' ***               : ファイル名称に付加する文字列( _cl など )
    ' ***   戻り値      : CRLF付きのファイル名称
    ' *********************************************************************************************
    Public Function CnvFileName(ByVal h_sFileName As String, _
                       Optional ByRef h_sCrlfStr As String = DEF_CRLF_FLE) As String

        Dim sRetFile As String = ""

        Try
            ' Builds the folder, a backslash, the base name, the suffix, a dot and the extension,
            ' so with the default suffix D:\w\in.txt gives D:\w\in_cl.txt. The suffix argument is
            ' ByRef but is not changed. After an error, Finally still returns sRetFile, which is
            ' then empty.
            sRetFile = clsCmnFile.CnvFNFolderName(h_sFileName, False) & "\" & clsCmnFile.CnvFNBaseName(h_sFileName, False) & h_sCrlfStr & "." & clsCmnFile.CnvFNExtensionName(h_sFileName, False)

        Catch
            sErrMess = "clsConData.CnvFileName() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
              & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source

        Finally
            ' ***   返却値設定
            CnvFileName = sRetFile
        End Try

    End Function

End Class
