' Exports the rows of a DataView to a file in one of six formats picked by ptyConMode:
' comma-separated text, unseparated text, an Excel workbook built through COM automation, SQL
' INSERT statements, a COBOL-style record layout, or a schema file generated from that layout. A
' caller sets the file name, mode, data view, field table and option flags through the properties,
' calls ChkAllPropaty to validate the target path, then calls PutExpMain with a progress bar.
' PutExpMain dispatches to one writer per mode; the text writers build the whole output in a
' StringBuilder and write it as Shift_JIS in one go at the end. Problems are reported by setting
' sErrMess instead of throwing, so callers read ptyErrMess after any False result. The export
' loops call Application.DoEvents, which lets a UI handler set ptyStpFlg to end them early.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Class clsExpData
    '/ 定数定義
    Public Const SCHE_FILE As String = "schema.ini"
    ''' <summary>
    ''' Name of the temporary layout file written into the export folder by the INI mode and deleted
    ''' once the schema has been built from it.
    ''' </summary>
    Public Const WORK_FILE As String = "schewk.cob"
    ''' <summary>
    ''' Encoding name passed to Encoding.GetEncoding for every text file this class writes.
    ''' </summary>
    Private Const ECD_STR As String = "shift_jis"
    '/ クラス定義
    Private clsCmnFile As clsCmnFile.clsCmnFile
    Private clsConData As clsConData.clsConData
    Private clsCreSche As clsCreSche.clsCreSche
    '/ 変数定義
    Private sConMode As String
    Private sExpFile As String
    ''' <summary>
    ''' Status text shared by all methods: checks and writers set it on failure, and PutExpMain puts
    ''' its outcome in front of whatever is already there, including the success note left by
    ''' ChkExpFile.
    ''' </summary>
    Private sErrMess As String
    Private sSQLCmd As String
    Private oDatTbl As DataView
    ''' <summary>
    ''' 1-based row cursor of the running export; PutExpMain reports iRowCnt - 1 as the number of
    ''' rows written, relying on the For loop leaving it one past iRowMax.
    ''' </summary>
    Private iRowCnt As Integer
    Private iRowMax As Integer
    ''' <summary>
    ''' 1-based column cursor; DataView cells are read at iColCnt - 1 but g_fldInfo at iColCnt.
    ''' </summary>
    Private iColCnt As Integer
    Private iColMax As Integer
    ''' <summary>
    ''' Per-column type, size and name, indexed from 1 to the column count, so the array needs at
    ''' least column count + 1 entries and element 0 is not read here. Type "9" is formatted as a
    ''' number and every other type as text.
    ''' </summary>
    Public g_fldInfo() As clsConData.clsConData.g_typFldInfo
    ''' <summary>
    ''' Adds a header: a quoted name row in CSV, a first sheet row in XLS, and a column list in each
    ''' SQL INSERT.
    ''' </summary>
    Private bTitle As Boolean
    ''' <summary>
    ''' Only the TXT writer reads this; it decides whether each record ends with a line break.
    ''' </summary>
    Private bCrlf As Boolean
    Private bSemi As Boolean
    ''' <summary>
    ''' These formatting flags are read by CnvFldChr (quote, left and right trim of text) and
    ''' CnvFldNum (quote, zero fill, space fill of numbers); the SQL writer does not apply them.
    ''' </summary>
    Private bQuoChr As Boolean
    Private bLtrim As Boolean
    Private bRtrim As Boolean
    Private bQuoNum As Boolean
    Private bZerSet As Boolean
    Private bZerCut As Boolean
    Private sTblName As String
    ''' <summary>
    ''' Stop request; every export loop checks it after each column and row and leaves its loop.
    ''' Within this class only Clear sets it back to False.
    ''' </summary>
    Private bStpFlg As Boolean

    ''' <summary>
    ''' Clear runs before the helper classes exist; a failure while creating the helpers is left in
    ''' sErrMess rather than thrown, so the object can exist with helpers still Nothing.
    ''' </summary>
    Public Sub New()
        Try
            '/ 変数クリア
            Call Clear()
            '/ クラス生成
            clsCmnFile = New clsCmnFile.clsCmnFile
            clsConData = New clsConData.clsConData
            clsCreSche = New clsCreSche.clsCreSche

        Catch

            sErrMess = "clsExpData.New() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source

        End Try
    End Sub

    Public Property ptyConMode() As String
        Get
            ptyConMode = sConMode
        End Get
        Set(h_sConMode As String)
            sConMode = h_sConMode
        End Set
    End Property

    Public Property ptyExpFile() As String
        Get
            ptyExpFile = sExpFile
        End Get
        Set(h_sExpFile As String)
            sExpFile = h_sExpFile
        End Set
    End Property

    Public Property ptyDatTbl() As DataView
        Get
            ptyDatTbl = oDatTbl
        End Get
        Set(h_oDatTbl As DataView)
            oDatTbl = h_oDatTbl
        End Set
    End Property

    Public Property ptyBTitle() As Boolean
        Get
            ptyBTitle = bTitle
        End Get
        Set(h_bTitle As Boolean)
            bTitle = h_bTitle
        End Set
    End Property

    Public Property ptyBCrlf() As Boolean
        Get
            ptyBCrlf = bCrlf
        End Get
        Set(h_bCrlf As Boolean)
            bCrlf = h_bCrlf
        End Set
    End Property

    Public Property ptyBSemi() As Boolean
        Get
            ptyBSemi = bSemi
        End Get
        Set(h_bSemi As Boolean)
            bSemi = h_bSemi
        End Set
    End Property

    Public Property ptyBQuoChr() As Boolean
        Get
            ptyBQuoChr = bQuoChr
        End Get
        Set(h_bQuoChr As Boolean)
            bQuoChr = h_bQuoChr
        End Set
    End Property

    Public Property ptyBLtrim() As Boolean
        Get
            ptyBLtrim = bLtrim
        End Get
        Set(h_bLtrim As Boolean)
            bLtrim = h_bLtrim
        End Set
    End Property

    Public Property ptyBRtrim() As Boolean
        Get
            ptyBRtrim = bRtrim
        End Get
        Set(h_bRtrim As Boolean)
            bRtrim = h_bRtrim
        End Set
    End Property

    Public Property ptyBQuoNum() As Boolean
        Get
            ptyBQuoNum = bQuoNum
        End Get
        Set(h_bQuoNum As Boolean)
            bQuoNum = h_bQuoNum
        End Set
    End Property

    Public Property ptyBZerSet() As Boolean
        Get
            ptyBZerSet = bZerSet
        End Get
        Set(h_bZerSet As Boolean)
            bZerSet = h_bZerSet
        End Set
    End Property

    Public Property ptyBZerCut() As Boolean
        Get
            ptyBZerCut = bZerCut
        End Get
        Set(h_bZerCut As Boolean)
            bZerCut = h_bZerCut
        End Set
    End Property

    ''' <summary>
    ''' Exposes the same array as the public g_fldInfo field; the setter stores the caller's array
    ''' reference.
    ''' </summary>
    Public Property ptyFldInfo() As clsConData.clsConData.g_typFldInfo()
        Get
            ptyFldInfo = g_fldInfo
        End Get
        Set(h_fldInfo As clsConData.clsConData.g_typFldInfo())
            g_fldInfo = h_fldInfo
        End Set
    End Property

    ''' <summary>
    ''' Can be set while an export runs, since the loops yield through Application.DoEvents; once
    ''' set, it stays True for the next PutExpMain call unless Clear is called first.
    ''' </summary>
    Public Property ptyStpFlg() As Boolean
        Get
            ptyStpFlg = bStpFlg
        End Get
        Set(h_bStpFlg As Boolean)
            bStpFlg = h_bStpFlg
        End Set
    End Property

    ''' <summary>
    ''' Used as the table name in SQL INSERT statements and as the 01-level record name in the COB
    ''' layout.
    ''' </summary>
    Public Property ptyTblName() As String
        Get
            ptyTblName = sTblName
        End Get
        Set(h_sTblName As String)
            sTblName = h_sTblName
        End Set
    End Property

    Public ReadOnly Property ptyErrMess() As String
        Get
            ptyErrMess = sErrMess

        End Get
    End Property

    ''' <summary>
    ''' Resets only the progress counters and the stop flag; output options, file name, data view
    ''' and sErrMess keep their values, so a reused instance keeps its settings.
    ''' </summary>
    Public Sub Clear()
        Try
            iRowCnt = 0
            iRowMax = 0
            iColCnt = 0
            iColMax = 0
            bStpFlg = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Validates only the export file; mode, data view and field table are not checked here. The
    ''' function result defaults to False, so the early Exit Function returns False.
    ''' </summary>
    Public Function ChkAllPropaty() As Boolean
        If ChkExpFile(sExpFile) = False Then Exit Function
        '
        Return True
        '
    End Function

    ''' <summary>
    ''' Runs the path checks in order and stops at the first failure, leaving its message in
    ''' sErrMess: blank name, then each part (base name, extension, drive, folder, full path) that
    ''' clsCmnFile returns as empty, then a missing folder, then an existing file. An existing file
    ''' is refused here; the writers themselves open with append set to False and would overwrite.
    ''' On success sErrMess holds an informational note that PutExpMain later keeps after its own
    ''' result.
    ''' </summary>
    Private Function ChkExpFile(ByVal h_sFileName As String) As Boolean
        '
        Try
            If Trim(h_sFileName) = "" Then
                sErrMess = "エクスポートファイルが指定されていません。"
                Exit Function
            ElseIf clsCmnFile.CnvFNBaseName(h_sFileName, False) = "" Then
                sErrMess = "指定されたエクスポートファイルが不正です。"
                Exit Function
            ElseIf clsCmnFile.CnvFNExtensionName(h_sFileName, False) = "" Then
                sErrMess = "指定されたエクスポートファイルが不正です。"
                Exit Function
            ElseIf clsCmnFile.CnvFNDriveName(h_sFileName, False) = "" Then
                sErrMess = "指定されたエクスポートファイルが不正です。"
                Exit Function
            ElseIf clsCmnFile.CnvFNFolderName(h_sFileName, False) = "" Then
                sErrMess = "指定されたエクスポートファイルが不正です。"
                Exit Function
            ElseIf clsCmnFile.CnvFNFullPathName(h_sFileName, False) = "" Then
                sErrMess = "指定されたエクスポートファイルが不正です。"
                Exit Function
            ElseIf clsCmnFile.ChkFNFolder(clsCmnFile.CnvFNFolderName(h_sFileName, False)) = False Then
                sErrMess = "指定されたエクスポートフォルダが見つかりません。"
                Exit Function
            ElseIf clsCmnFile.ChkFNFile(h_sFileName) = True Then
                sErrMess = "既にエクスポートファイルが存在します。"
                Exit Function
            End If
            '
            sErrMess = "エクスポートファイル" & h_sFileName & "を作成します。"
            ChkExpFile = True

        Catch
            '
            sErrMess = "clsExpData.ChkExpFile() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source

        End Try
    End Function

    ''' <summary>
    ''' Sets the shared counters and the progress bar range from the view, runs the writer for
    ''' sConMode, then rewrites sErrMess as a result message followed by the earlier text. Example:
    ''' 3 rows exported as CSV leave iRowCnt at 4, so the message reads 3件. A Nothing data view
    ''' fails at .Count and is caught, returning False.
    ''' </summary>
    Public Function PutExpMain(ByRef h_oProBar As ProgressBar) As Boolean
        '
        Try
            '
            iRowCnt = 0
            ' Count gives the rows visible through the view, after any row filter, while the
            ' column count comes from the underlying table.
            iRowMax = oDatTbl.Count
            iColCnt = 0
            iColMax = oDatTbl.Table.Columns.Count

            ' Value is set before the new range so the bar starts at 0; the writers later set
            ' Value to the 1-based row number, which never exceeds this Maximum.
            h_oProBar.Value = iRowCnt
            h_oProBar.Minimum = iRowCnt
            h_oProBar.Maximum = iRowMax
            '
            Select Case sConMode
                Case "CSV"
                    PutExpMain = PutExpCsv(oDatTbl, sExpFile, h_oProBar)
                Case "TXT"
                    PutExpMain = PutExpTsv(oDatTbl, sExpFile, h_oProBar)
                Case "XLS"
                    PutExpMain = PutExpXls(oDatTbl, sExpFile, h_oProBar)
                Case "SQL"
                    PutExpMain = PutExpSql(oDatTbl, sExpFile, h_oProBar)
                Case "INI"
                    PutExpMain = PutExpIni(oDatTbl, sExpFile, h_oProBar)
                Case "COB"
                    PutExpMain = PutExpCob(oDatTbl, sExpFile, h_oProBar)
            End Select
            '
            If bStpFlg = True Then
                ' Checked before the success test, so a stopped export is reported as interrupted
                ' even when the writer saved a partial file and returned True.
                sErrMess = "データ出力が中断されました。" & vbNewLine & sErrMess
                Exit Function
            End If
            '
            If PutExpMain = True Then
                ' INI and COB write no data rows and set iRowCnt to 2, so this reports 1件; an
                ' empty view leaves iRowCnt at 1 and reports 0件.
                sErrMess = iRowCnt - 1 & "件のデータを出力しました。" & vbNewLine & sErrMess
            Else
                sErrMess = "データ出力に失敗しました。" & vbNewLine & sErrMess
            End If
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpMain() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Turns a database null into 0 so numeric formatting and the SQL VALUES list get a number;
    ''' other values pass through unchanged.
    ''' </summary>
    Private Function CnvNullToInt(ByVal oData As Object) As Object
        If oData Is DBNull.Value Then
            Return 0
        Else
            Return oData
        End If
    End Function

    ''' <summary>
    ''' Turns a database null into an empty string; used for text fields and column names.
    ''' </summary>
    Private Function CnvNullToStr(ByVal oData As Object) As Object
        If oData Is DBNull.Value Then
            Return ""
        Else
            Return oData
        End If
    End Function

    ''' <summary>
    ''' Applies the text options in a fixed order, trimming before quoting, so the quotes enclose
    ''' the trimmed value: "  ab " with all three flags set becomes ab wrapped in double quotes.
    ''' </summary>
    Private Function CnvFldChr(ByVal h_sFldData As String) As String
        '
        CnvFldChr = h_sFldData
        '
        If bLtrim = True Then
            CnvFldChr = LTrim(CnvFldChr)
        End If
        '
        If bRtrim = True Then
            CnvFldChr = RTrim(CnvFldChr)
        End If
        '
        If bQuoChr = True Then
            CnvFldChr = """" & CnvFldChr & """"
        End If
    End Function

    ''' <summary>
    ''' h_iByte is the field size from g_fldInfo; with a size of 0 or less only the quoting step can
    ''' change the value.
    ''' </summary>
    Private Function CnvFldNum(ByVal h_sFldData As String, Optional ByVal h_iByte As Integer = 0) As String
        '
        CnvFldNum = h_sFldData
        '
        If bZerSet = True And h_iByte > 0 Then
            ' Val drops leading zeros and any text after the number, then zeros fill up to h_iByte
            ' characters after the sign: "42" with width 5 gives "00042", "-42" gives "-0042", and
            ' a null read as 0 gives "00000". A value longer than h_iByte makes the Space count
            ' negative, which raises an error that fails the whole export.
            CnvFldNum = IIf(Val(CnvFldNum) < 0, "-", "") & Space(h_iByte - Val(CnvFldNum).ToString.Length).Replace(" ", "0") & Math.Abs(Val(CnvFldNum)).ToString
        End If
        '
        If bZerCut = True And h_iByte > 0 Then
            ' Space fill right-aligns the number: "42" at width 5 becomes three spaces then 42.
            ' When zero fill also ran, Val strips those zeros again, so space fill wins; a value
            ' wider than h_iByte raises the same Space error.
            CnvFldNum = Space(h_iByte - Val(CnvFldNum).ToString.Length) & Val(CnvFldNum).ToString
        End If
        '
        If bQuoNum = True Then
            CnvFldNum = """" & CnvFldNum & """"
        End If
    End Function

    ''' <summary>
    ''' Builds every line in memory and writes the file once at the end, so a stop still produces a
    ''' file holding the header and the rows finished so far, and the function returns True; a row
    ''' cut short still ends with a line break. It reads oDatTbl and writes sExpFile, the class
    ''' fields, rather than its parameters. Header names are always quoted; data fields are quoted
    ''' only through the CnvFldChr and CnvFldNum options.
    ''' </summary>
    Private Function PutExpCsv(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        Dim sSBl As New StringBuilder
        Dim sExpTxt As IO.StreamWriter = Nothing
        '
        Try
            '
            If bTitle = True Then
                For iColCnt = 1 To iColMax
                    ' 列タイトル
                    sSBl.Append(IIf(iColCnt = 1, "", ",") & """" & CnvNullToStr(oDatTbl.Table.Columns(iColCnt - 1).ColumnName) & """")
                    '
                    If bStpFlg = True Then Exit For
                Next
                '
                sSBl.Append(vbNewLine)
            End If
            '
            For iRowCnt = 1 To iRowMax
                '
                h_oProBar.Value = iRowCnt
                ' DoEvents lets the form repaint the bar and run a handler that sets ptyStpFlg;
                ' the inner loop calls it again for each cell.
                Application.DoEvents()
                '
                For iColCnt = 1 To iColMax
                    '
                    Application.DoEvents()
                    '
                    Select Case g_fldInfo(iColCnt).g_sFldTypX
                        ' "X" and Case Else take the same text path; only "9" goes through numeric
                        ' formatting with the field size.
                        Case "X"
                            sSBl.Append(IIf(iColCnt = 1, "", ",") & CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))))
                        Case "9"
                            sSBl.Append(IIf(iColCnt = 1, "", ",") & CnvFldNum(CnvNullToInt(oDatTbl(iRowCnt - 1)(iColCnt - 1)), g_fldInfo(iColCnt).g_iFldSizN))
                        Case Else
                            sSBl.Append(IIf(iColCnt = 1, "", ",") & CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))))
                    End Select
                    '
                    If bStpFlg = True Then Exit For
                Next
                '
                sSBl.Append(vbNewLine)
                '
                If bStpFlg = True Then Exit For
            Next
            '
            sExpTxt = New StreamWriter(sExpFile, False, System.Text.Encoding.GetEncoding(ECD_STR))
            sExpTxt.Write(sSBl.ToString)
            sExpTxt.Flush()
            PutExpCsv = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpCsv() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
            ' Runs on success and on failure alike, so a writer opened before an error is still
            ' closed.
            If sExpTxt IsNot Nothing Then
                sExpTxt.Close : sExpTxt.Dispose : sExpTxt = Nothing
            End If
            sSBl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same in-memory approach as the CSV writer but with no header and nothing between fields, so
    ''' column boundaries come only from the trimming, quoting and fill options. Records are
    ''' separated only when bCrlf is set; otherwise all rows run together. Example: "AB" then 7 with
    ''' size 3 and zero fill give AB007.
    ''' </summary>
    Private Function PutExpTsv(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        Dim sSBl As New StringBuilder
        Dim sExpTxt As IO.StreamWriter = Nothing
        '
        Try
            '
            For iRowCnt = 1 To iRowMax
                '
                h_oProBar.Value = iRowCnt
                Application.DoEvents()
                '
                For iColCnt = 1 To iColMax
                    '
                    Application.DoEvents()
                    '
                    Select Case g_fldInfo(iColCnt).g_sFldTypX
                        Case "X"
                            sSBl.Append(CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))))
                        Case "9"
                            sSBl.Append(CnvFldNum(CnvNullToInt(oDatTbl(iRowCnt - 1)(iColCnt - 1)), g_fldInfo(iColCnt).g_iFldSizN))
                        Case Else
                            sSBl.Append(CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))))
                    End Select
                    '
                    If bStpFlg = True Then Exit For
                Next
                '
                If bCrlf = True Then
                    sSBl.Append(vbNewLine)
                End If
                '
                If bStpFlg = True Then Exit For
            Next
            '
            sExpTxt = New StreamWriter(sExpFile, False, System.Text.Encoding.GetEncoding(ECD_STR))
            sExpTxt.Write(sSBl.ToString)
            sExpTxt.Flush()
            PutExpTsv = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpTsv() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
            If sExpTxt IsNot Nothing Then
                sExpTxt.Close : sExpTxt.Dispose : sExpTxt = Nothing
            End If
            sSBl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Drives Excel through late-bound COM: a hidden instance, a new workbook, cells filled one at
    ''' a time on the first sheet, then SaveAs, Close and Quit. Each COM object obtained is released
    ''' with ClrObject after its last use so no runtime wrapper keeps Excel referenced after Quit.
    ''' Header text comes from g_fldInfo names, not from the DataView column names used by CSV and
    ''' SQL. On a stop the partial sheet is still saved and True is returned.
    ''' </summary>
    Private Function PutExpXls(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        '/ Excelクラス
        Dim oExcel As Object = Nothing
        Dim oBook As Object = Nothing, oBooks As Object = Nothing
        Dim oSheet As Object = Nothing, oSheets As Object = Nothing
        Dim oCells As Object = Nothing, oCell As Object = Nothing, oRange As Object = Nothing
        '
        Dim iAdd As Integer = 0
        '
        Try
            '/ Excelオブジェクト生成
            oExcel = CreateObject("Excel.Application")
            ' Alerts are off so the hidden instance shows no prompt during SaveAs and Close; they
            ' are turned back on just before Quit.
            oExcel.Application.DisplayAlerts = False
            oExcel.Visible = False
            '
            oBooks = oExcel.Workbooks
            oBook = oBooks.Add
            oSheets = oBook.Sheets
            oSheet = oSheets(1)
            '
            oCells = oSheet.Cells
            oRange = oSheet.Range("A1")
            '
            If bTitle = True Then
                ' iAdd shifts data down one row when a header is written; Excel cells are 1-based,
                ' so view row 1 lands in sheet row 1 + iAdd.
                iAdd = 1
                For iColCnt = 1 To iColMax
                    '
                    Application.DoEvents()
                    '
                    oCell = oCells(1, iColCnt)
                    oCell.Value = g_fldInfo(iColCnt).g_sFldName
                    Call ClrObject(oCell)
                    '
                    If bStpFlg = True Then Exit For
                Next
            End If
            '
            For iRowCnt = 1 To iRowMax
                '
                h_oProBar.Value = iRowCnt
                Application.DoEvents()
                '
                For iColCnt = 1 To iColMax
                    '
                    Application.DoEvents()
                    '
                    Select Case g_fldInfo(iColCnt).g_sFldTypX
                        Case "X"
                            oCell = oCells(iRowCnt + iAdd, iColCnt)
                            oCell.Value = CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1)))
                            Call ClrObject(oCell)
                        Case "9"
                            oCell = oCells(iRowCnt + iAdd, iColCnt)
                            oCell.Value = CnvFldNum(CnvNullToInt(oDatTbl(iRowCnt - 1)(iColCnt - 1)), g_fldInfo(iColCnt).g_iFldSizN)
                            Call ClrObject(oCell)
                        Case Else
                            oCell = oCells(iRowCnt + iAdd, iColCnt)
                            oCell.Value = CnvFldChr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1)))
                            Call ClrObject(oCell)
                    End Select
                    '
                    If bStpFlg = True Then Exit For
                Next
                '
                If bStpFlg = True Then Exit For
            Next
            '
            oRange.Select()
            '
            Call ClrObject(oCells)
            ' A1 has just been selected, so the saved book opens with the selection at the top
            ' left; the range, sheet and sheet collection are released before the book is saved.
            Call ClrObject(oRange)
            Call ClrObject(oSheet)
            Call ClrObject(oSheets)
            '
            oBook.SaveAs(h_sExpFile)
            ' The book is closed before its Workbooks collection, and both are released before
            ' Quit.
            oBook.Close()
            oBooks.Close()
            Call ClrObject(oBook)
            Call ClrObject(oBooks)
            '
            oExcel.Application.DisplayAlerts = True
            oExcel.Quit()
            Call ClrObject(oExcel)
            '
            PutExpXls = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpXls() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
            ' 隠れた Excel を残さない (保存していないブックは警告なしで閉じる)
            If oExcel IsNot Nothing Then oExcel.Quit()
            Call ClrObject(oExcel)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Calls ReleaseComObject until the wrapper's count reaches 0, so the object is fully released
    ''' even if it was handed out more than once. Errors, such as a Nothing or non-COM argument, are
    ''' swallowed. Setting the ByVal parameter to Nothing clears only the local copy: the caller's
    ''' variable still refers to the released wrapper and must not be used again.
    ''' </summary>
    Private Sub ClrObject(ByVal h_oObj As Object)
        '
        Try
            Do While (System.Runtime.InteropServices.Marshal.ReleaseComObject(h_oObj) > 0)
            Loop
        Catch
        Finally
            h_oObj = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes one INSERT per view row, repeating the column list in each when bTitle is set. Text
    ''' values are enclosed in single quotes with each single quote doubled; numbers are written raw
    ''' with null as 0. Example: Name O'Neil and Qty 3 in table T with a header and bSemi give
    ''' INSERT INTO T (Name,Qty)  VALUES ('O''Neil',3); with two spaces before VALUES. A stop
    ''' mid-row leaves that statement unfinished in the saved file.
    ''' </summary>
    Private Function PutExpSql(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        Dim sSBl As New StringBuilder
        Dim sExpTxt As IO.StreamWriter = Nothing
        '
        Try
            '
            For iRowCnt = 1 To iRowMax
                '
                h_oProBar.Value = iRowCnt
                Application.DoEvents()
                '
                sSBl.Append("INSERT INTO " & sTblName)
                '
                If bTitle = True Then
                    ' The list opens at the first column and closes at the last with a trailing
                    ' space; column names are written unquoted.
                    For iColCnt = 1 To iColMax
                        ' 列タイトル
                        sSBl.Append(IIf(iColCnt = 1, " (", ",") & CnvNullToStr(oDatTbl.Table.Columns(iColCnt - 1).ColumnName) & IIf(iColCnt = iColMax, ") ", ""))
                        '
                        If bStpFlg = True Then Exit For
                    Next
                End If
                '
                For iColCnt = 1 To iColMax
                    '
                    Application.DoEvents()
                    '
                    Select Case g_fldInfo(iColCnt).g_sFldTypX
                        Case "X"
                            sSBl.Append(IIf(iColCnt = 1, " VALUES (", ",") & "'" & Replace(CStr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))), "'", "''") & "'" & IIf(iColCnt = iColMax, ")", ""))
                        Case "9"
                            sSBl.Append(IIf(iColCnt = 1, " VALUES (", ",") & CnvNullToInt(oDatTbl(iRowCnt - 1)(iColCnt - 1)) & IIf(iColCnt = iColMax, ")", ""))
                        Case Else
                            sSBl.Append(IIf(iColCnt = 1, " VALUES (", ",") & "'" & Replace(CStr(CnvNullToStr(oDatTbl(iRowCnt - 1)(iColCnt - 1))), "'", "''") & "'" & IIf(iColCnt = iColMax, ")", ""))
                    End Select
                    '
                    If bStpFlg = True Then Exit For
                Next
                '
                If bSemi = True Then
                    sSBl.Append(";")
                End If
                '
                sSBl.Append(vbNewLine)
                '
                If bStpFlg = True Then Exit For
            Next
            '
            sExpTxt = New StreamWriter(sExpFile, False, System.Text.Encoding.GetEncoding(ECD_STR))
            sExpTxt.Write(sSBl.ToString)
            sExpTxt.Flush()
            PutExpSql = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpSql() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
            If sExpTxt IsNot Nothing Then
                sExpTxt.Close : sExpTxt.Dispose : sExpTxt = Nothing
            End If
            sSBl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a schema file in two stages: the COB layout is written to WORK_FILE in the export
    ''' folder, then clsCreSche takes that file as both copy and data file and writes the schema to
    ''' h_sExpFile. The work file is deleted only after the schema is created; the early exits leave
    ''' it in the folder. Progress jumps from 0 to the row total, since no data rows are processed.
    ''' </summary>
    Private Function PutExpIni(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        Try
            '
            If PutExpCob(h_oDatTbl, clsCmnFile.CnvFNFolderName(h_sExpFile, False) & "\" & WORK_FILE, h_oProBar) = False Then
                sErrMess = "コピー句の作成に失敗しました。 /" & sErrMess
                Exit Function
            End If
            '
            h_oProBar.Value = 0

            '/ スキーマ設定
            clsCreSche.Clear()
            clsCreSche.ptyConMode = 110
            clsCreSche.ptyCpyFile = clsCmnFile.CnvFNFolderName(h_sExpFile, False) & "\" & WORK_FILE
            clsCreSche.ptyDatFile = clsCmnFile.CnvFNFolderName(h_sExpFile, False) & "\" & WORK_FILE
            clsCreSche.ptySchFile = h_sExpFile
            If clsCreSche.ChkAllPropaty() = False Then
                sErrMess = "スキーマ設定に失敗しました。 /" & clsCreSche.ptyErrMess
                Exit Function
            End If
            '
            Dim bRet As Boolean = clsCreSche.CreScheFile()
            '
            clsCreSche.Clear()
            '
            If bRet = False Then
                sErrMess = "スキーマ作成に失敗しました。 /" & clsCreSche.ptyErrMess
                Exit Function
            End If
            '
            If clsCmnFile.ChkFNFile(clsCmnFile.CnvFNFolderName(h_sExpFile, False) & "\" & WORK_FILE) = True Then
                ' Kill removes the work file so only the schema remains in the export folder.
                Kill(clsCmnFile.CnvFNFolderName(h_sExpFile, False) & "\" & WORK_FILE)
            End If
            '
            h_oProBar.Value = iRowMax
            Application.DoEvents()
            '
            iRowCnt = 2
            PutExpIni = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpIni() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes a record layout from column metadata only; no data rows are read. The first output
    ''' line is the 01 level named after sTblName with prefix 000001, and column n adds a 03 level
    ''' line with prefix n + 1. Each name is padded to 16 characters and made full-width by
    ''' CnvDatToRPad; the PIC clause takes the type letter and the size from g_fldInfo. Example:
    ''' column CODE, type X, size 6 gives 000002, then ＣＯＤＥ plus 24 half-width spaces, then PIC
    ''' X(006).
    ''' </summary>
    Private Function PutExpCob(ByVal h_oDatTbl As DataView,
                               ByVal h_sExpFile As String,
                               ByRef h_oProBar As ProgressBar) As Boolean
        '
        Dim sSBl As New StringBuilder
        Dim sExpTxt As IO.StreamWriter = Nothing
        '
        Try
            ' 76ｹﾀ+CrLf
            ' 000000 * 01    FORM1.
            ' 000000 *     03  公演ｺｰﾄﾞ                      PIC  X( 6).
            '
            sSBl.Append(Format(1, "000000 "))
            sSBl.Append("01  " & sTblName & ".")
            sSBl.Append(vbNewLine)
            '
            For iCnt1 As Integer = 1 To iColMax
                Application.DoEvents()
                '
                sSBl.Append(Format(iCnt1 + 1, "000000 "))
                sSBl.Append("    03  ")
                sSBl.Append(CnvDatToRPad(CnvNullToStr(oDatTbl.Table.Columns(iCnt1 - 1).ColumnName), 16, True))
                sSBl.Append("  PIC  ")
                ' #000 pads the size to at least three digits: 6 gives 006 and 1234 stays 1234.
                sSBl.Append(g_fldInfo(iCnt1).g_sFldTypX & "(" & Format(g_fldInfo(iCnt1).g_iFldSizN, "#000") & ").")
                sSBl.Append(vbNewLine)
                '
                If bStpFlg = True Then Exit For
            Next
            '
            sExpTxt = New StreamWriter(h_sExpFile, False, System.Text.Encoding.GetEncoding(ECD_STR))
            sExpTxt.Write(sSBl.ToString)
            sExpTxt.Flush()
            '
            h_oProBar.Value = iRowMax

            Application.DoEvents()

            ' Set so PutExpMain reports a single item written.
            iRowCnt = 2
            PutExpCob = True
            '
        Catch ex As Exception
            '
            sErrMess = "clsExpData.PutExpCob() でエラーが発生しました。" & vbNewLine _
                     & Err.Description & vbNewLine & vbNewLine _
                     & "Err:" & Err.Number & "   " & Err.Erl & "行目 /" & Err.Source
        Finally
            If sExpTxt IsNot Nothing Then
                sExpTxt.Close : sExpTxt.Dispose : sExpTxt = Nothing
            End If
            sSBl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Right-pads to h_iByte characters, a character count, with h_sSpc, then optionally converts
    ''' to full-width. Data already longer than h_iByte is returned unpadded and untruncated, and a
    ''' width of 1 or less adds no padding.
    ''' </summary>
    Private Function CnvDatToRPad(ByVal h_sData As String, ByVal h_iByte As Integer, Optional ByVal h_bFldWide As Boolean = False, Optional ByVal h_sSpc As String = " ") As String
        '/ **********************************************************************
        '/
        '/   機能    : データを右埋めする関数
        '/   返り値  : String - 値
        '/   機能説明: データを右埋めする
        '/   備考    :
        '/
        '/ **********************************************************************
        Dim sBuff As String
        '
        If h_sData.Length > h_iByte Then
            sBuff = h_sData
        Else
            If h_iByte > 1 Then
                sBuff = h_sData & Replace(Space(h_iByte - h_sData.Length), " ", h_sSpc)
            Else
                sBuff = h_sData
            End If
        End If
        '
        If h_bFldWide = True Then
            sBuff = StrConv(sBuff, vbWide)
        End If
        '
        If System.Text.Encoding.Default.GetByteCount(h_sSpc) = 1 Then
            ' Every full-width form of h_sSpc becomes two one-byte pad characters, so each pad
            ' position keeps a two-byte width. "ID" at width 4 becomes full-width "ＩＤ" followed by
            ' four half-width spaces. Full-width spaces already in the data are split the same
            ' way.
            sBuff = Replace(sBuff, StrConv(h_sSpc, vbWide), h_sSpc & h_sSpc)
        End If
        '
        CnvDatToRPad = sBuff
        '
    End Function

    ''' <summary>
    ''' Mirror of CnvDatToRPad with the padding placed before the data: "7" at width 3 with pad "0"
    ''' gives 007. The same length, width and full-width rules apply, and any full-width form of the
    ''' pad character in the result is again split into two one-byte pad characters.
    ''' </summary>
    Private Function CnvDatToLPad(ByVal h_sData As String, ByVal h_iByte As Integer, Optional ByVal h_bFldWide As Boolean = False, Optional ByVal h_sSpc As String = " ") As String
        '/ **********************************************************************
        '/
        '/   機能    : データを左埋めする関数
        '/   返り値  : String - 値
        '/   機能説明: データを左埋めする
        '/   備考    :
        '/
        '/ **********************************************************************
        Dim sBuff As String
        '
        If h_sData.Length > h_iByte Then
            sBuff = h_sData
        Else
            If h_iByte > 1 Then
                sBuff = Replace(Space(h_iByte - h_sData.Length), " ", h_sSpc) & h_sData
            Else
                sBuff = h_sData
            End If
        End If
        '
        If h_bFldWide = True Then
            sBuff = StrConv(sBuff, vbWide)
        End If
        '
        If System.Text.Encoding.Default.GetByteCount(h_sSpc) = 1 Then
            sBuff = Replace(sBuff, StrConv(h_sSpc, vbWide), h_sSpc & h_sSpc)
        End If
        '
        CnvDatToLPad = sBuff
        '
    End Function

End Class
