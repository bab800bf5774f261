' 代替部品 (stub): Jet OLE DB (Microsoft.Jet.OLEDB.4.0) の代わり。
' Mono の System.Data には OLE DB が無く、Jet も Windows にしか無いため、Windows 以外のビルドでは
' このファイルを clsConData に組み込む (clsConData.vbproj の Condition)。ソース中の型が System.Data の
' 同名の型より先に結び付くので、clsConData.GetDataSet は書かれたまま動く。
' できること: GetConStr の接続文字列 (テキスト: フォルダ + schema.ini, Excel 8.0: .xls, HTML Import) と
' SELECT [TOP n] <* | 列,...> FROM <表> [WHERE 条件] [ORDER BY キー] だけ。
' WHERE と ORDER BY は DataView の RowFilter と Sort にそのまま渡す。
Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Only the connection string is held here: there is no Open, Close or State and nothing is
    ''' opened, whereas the real OleDbConnection opens a provider session.
    ''' </summary>
    Friend Class OleDbConnection
        Public Property ConnectionString As String = ""
    End Class

    Friend Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
    End Class

    Friend Class OleDbDataReader
    End Class

    Friend Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Private Const SQL_PTN As String = "^\s*SELECT\s+(?:TOP\s+(?<top>\d+)\s+)?(?<cols>.+?)\s+FROM\s+(?<tbl>\[[^\]]+\]|\S+)" &
                                          "(?:\s+WHERE\s+(?<whr>.+?))?(?:\s+ORDER\s+BY\s+(?<ord>.+?))?\s*;?\s*$"

        ''' <summary>
        ''' A new table named "Table" is always added, so a second Fill into the same DataSet throws
        ''' on the duplicate name. The real adapter fills the existing "Table" instead.
        ''' </summary>
        Public Function Fill(ByVal h_dDatSet As DataSet) As Integer
            Dim oTbl As New DataTable("Table")
            Dim iCnt As Integer = Fill(oTbl)
            h_dDatSet.Tables.Add(oTbl)
            Return iCnt
        End Function

        Public Function Fill(ByVal h_oTbl As DataTable) As Integer
            Dim oSql As Match = Regex.Match(SelectCommand.CommandText, SQL_PTN, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not oSql.Success Then
                Throw New InvalidOperationException("Jet 代替部品: SELECT [TOP n] 列 FROM 表 [WHERE] [ORDER BY] 以外は実行できません。")
            End If

            Dim dicPrm As Dictionary(Of String, String) = GetConPrm(SelectCommand.Connection.ConnectionString)
            Dim sSource As String = dicPrm("DATA SOURCE")
            Dim sExt As String = dicPrm("EXTENDED PROPERTIES")
            ' Without HDR=YES in the extended properties, the first row is read as data, whereas
            ' Jet treats a missing HDR as YES.
            Dim bHdr As Boolean = Regex.IsMatch(sExt, "HDR\s*=\s*YES", RegexOptions.IgnoreCase)
            Dim sTbl As String = oSql.Groups("tbl").Value.Trim("["c, "]"c)
            Dim oAll As DataTable

            If sExt.ToUpper.StartsWith("EXCEL") Then
                oAll = ReadExcel(sSource, sTbl.TrimEnd("$"c), bHdr)
            ElseIf sExt.ToUpper.StartsWith("HTML") Then
                oAll = ReadHtml(sSource, bHdr)
            Else
                oAll = ReadText(sSource, sTbl, bHdr)
            End If

            ' 条件・並び・件数・列
            Dim oView As New DataView(oAll)
            ' WHERE and ORDER BY go to DataView RowFilter and Sort, so only DataColumn expression
            ' syntax works there, not Jet's own SQL functions.
            oView.RowFilter = oSql.Groups("whr").Value
            oView.Sort = oSql.Groups("ord").Value
            Dim sCols As String = oSql.Groups("cols").Value.Trim
            Dim oRes As DataTable
            If sCols = "*" Then
                oRes = oView.ToTable()
            Else
                oRes = oView.ToTable(False, sCols.Split(","c).Select(Function(s) s.Trim.Trim("["c, "]"c)).ToArray)
            End If
            Dim iTop As Integer = If(oSql.Groups("top").Success, CInt(oSql.Groups("top").Value), Integer.MaxValue)

            ' Columns are added without checking for existing ones, so filling a table that
            ' already has them throws. The count returned is every row in the table, not only the
            ' rows added as the real Fill reports.
            For Each oCol As DataColumn In oRes.Columns
                h_oTbl.Columns.Add(oCol.ColumnName, oCol.DataType)
            Next
            For iRow As Integer = 0 To Math.Min(iTop, oRes.Rows.Count) - 1
                h_oTbl.Rows.Add(oRes.Rows(iRow).ItemArray)
            Next
            Return h_oTbl.Rows.Count
        End Function

        ' 接続文字列を キー(大文字)=値 に分ける。値の "..." は外す。
        Private Function GetConPrm(ByVal h_sConStr As String) As Dictionary(Of String, String)
            Dim dicPrm As New Dictionary(Of String, String) From {{"DATA SOURCE", ""}, {"EXTENDED PROPERTIES", ""}}
            For Each oPrm As Match In Regex.Matches(h_sConStr, "\s*([^=;]+?)\s*=\s*(""[^""]*""|[^;]*)")
                dicPrm(oPrm.Groups(1).Value.ToUpper) = oPrm.Groups(2).Value.Trim(""""c).Trim
            Next
            Return dicPrm
        End Function

        Private Shared Function CnvPath(ByVal h_sPath As String) As String
            Return h_sPath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        ' 列の型: schema.ini の数値型は Decimal、それ以外は文字列
        Private Shared Function GetColType(ByVal h_sType As String) As Type
            Select Case h_sType.ToUpper
                ' Every numeric schema.ini type becomes Decimal here, whereas Jet gives each type
                ' its own .NET type.
                Case "BYTE", "SHORT", "INTEGER", "LONG", "CURRENCY", "SINGLE", "DOUBLE", "FLOAT", "DECIMAL", "NUMERIC", "NUMBER"
                    Return GetType(Decimal)
                Case Else
                    Return GetType(String)
            End Select
        End Function

        ' 値を列の型に合わせる。数値にならない値は NULL
        Private Shared Function CnvValue(ByVal h_sValue As String, ByVal h_oType As Type) As Object
            Dim dValue As Decimal
            If h_oType Is GetType(String) Then Return h_sValue
            If Decimal.TryParse(h_sValue.Trim, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dValue) Then Return dValue
            Return DBNull.Value
        End Function

        ' 見出しと行から表を作る。見出しが無い列は F1, F2, ...
        Private Shared Function MakeTable(ByVal h_lstRows As List(Of String()), ByVal h_bHdr As Boolean,
                                          Optional ByVal h_lstCols As List(Of KeyValuePair(Of String, Type)) = Nothing) As DataTable
            Dim oTbl As New DataTable("Table")
            Dim iColMax As Integer = If(h_lstRows.Count = 0, 0, h_lstRows.Max(Function(r) r.Length))
            If h_lstCols IsNot Nothing AndAlso h_lstCols.Count > 0 Then
                iColMax = h_lstCols.Count
            End If
            For iCol As Integer = 0 To iColMax - 1
                If h_lstCols IsNot Nothing AndAlso iCol < h_lstCols.Count Then
                    oTbl.Columns.Add(h_lstCols(iCol).Key, h_lstCols(iCol).Value)
                    Continue For
                End If
                ' schema.ini に型の無い列: 空でない値が全て数値なら Decimal、それ以外は文字列
                Dim iIdx As Integer = iCol
                Dim lstVal = h_lstRows.Skip(If(h_bHdr, 1, 0)).Select(Function(r) If(iIdx < r.Length, r(iIdx).Trim, "")).Where(Function(v) v <> "")
                Dim oType As Type = If(lstVal.Any AndAlso lstVal.All(Function(v) CnvValue(v, GetType(Decimal)) IsNot DBNull.Value), GetType(Decimal), GetType(String))
                If h_bHdr AndAlso h_lstRows.Count > 0 AndAlso iCol < h_lstRows(0).Length AndAlso h_lstRows(0)(iCol).Trim <> "" Then
                    oTbl.Columns.Add(h_lstRows(0)(iCol).Trim, oType)
                Else
                    oTbl.Columns.Add("F" & CStr(iCol + 1), oType)
                End If
            Next
            For iRow As Integer = If(h_bHdr, 1, 0) To h_lstRows.Count - 1
                Dim oRow As DataRow = oTbl.NewRow
                For iCol As Integer = 0 To Math.Min(iColMax, h_lstRows(iRow).Length) - 1
                    oRow(iCol) = CnvValue(h_lstRows(iRow)(iCol), oTbl.Columns(iCol).DataType)
                Next
                oTbl.Rows.Add(oRow)
            Next
            Return oTbl
        End Function

        ' *** テキスト: Data Source はフォルダ、表はその中のファイル名。書式はフォルダの schema.ini の同名の節
        Private Function ReadText(ByVal h_sFolder As String, ByVal h_sTbl As String, ByVal h_bHdr As Boolean) As DataTable
            Dim sFolder As String = CnvPath(h_sFolder)
            Dim sFile As String = Directory.GetFiles(sFolder).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), h_sTbl, StringComparison.OrdinalIgnoreCase))
            If sFile Is Nothing Then
                Throw New FileNotFoundException("Jet 代替部品: 表 " & h_sTbl & " が " & h_sFolder & " にありません。")
            End If

            ' schema.ini の節
            Dim dicSec As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim lstCols As New List(Of KeyValuePair(Of String, Type))
            Dim lstWidth As New List(Of Integer)
            Dim sIni As String = Directory.GetFiles(sFolder).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), "schema.ini", StringComparison.OrdinalIgnoreCase))
            If sIni IsNot Nothing Then
                Dim bIn As Boolean = False
                For Each sLine As String In File.ReadAllLines(sIni, Encoding.GetEncoding("shift_jis"))
                    If sLine.Trim.StartsWith("[") Then
                        bIn = String.Equals(sLine.Trim.Trim("["c, "]"c), Path.GetFileName(sFile), StringComparison.OrdinalIgnoreCase)
                    ElseIf bIn AndAlso sLine.Contains("=") Then
                        Dim sKey As String = sLine.Substring(0, sLine.IndexOf("=")).Trim
                        Dim sVal As String = sLine.Substring(sLine.IndexOf("=") + 1).Trim
                        Dim oCol As Match = Regex.Match(sKey & "=" & sVal, "^Col\d+=(\S+)\s+(\S+)(?:\s+Width\s+(\d+))?", RegexOptions.IgnoreCase)
                        If oCol.Success Then
                            lstCols.Add(New KeyValuePair(Of String, Type)(oCol.Groups(1).Value, GetColType(oCol.Groups(2).Value)))
                            lstWidth.Add(If(oCol.Groups(3).Success, CInt(oCol.Groups(3).Value), 0))
                        Else
                            dicSec(sKey) = sVal
                        End If
                    End If
                Next
            End If

            Dim oEnc As Encoding = Encoding.GetEncoding("shift_jis")
            If dicSec.ContainsKey("CharacterSet") Then
                Select Case dicSec("CharacterSet").ToUpper
                    Case "UNICODE" : oEnc = Encoding.Unicode
                    ' OEM and ANSI keep Shift-JIS here, whereas Jet uses the system's OEM or ANSI
                    ' code page.
                    Case "OEM", "ANSI"
                    Case Else : oEnc = Encoding.GetEncoding(CInt(dicSec("CharacterSet")))
                End Select
            End If
            Dim bHdr As Boolean = If(dicSec.ContainsKey("ColNameHeader"), dicSec("ColNameHeader").ToUpper = "TRUE", h_bHdr)
            Dim sFmt As String = If(dicSec.ContainsKey("Format"), dicSec("Format"), "CSVDelimited")
            Dim lstRows As New List(Of String())

            If sFmt.ToUpper = "FIXEDLENGTH" Then
                ' 行ごとにバイト幅で切る
                Dim bAll() As Byte = File.ReadAllBytes(sFile)
                Dim iPos As Integer = 0
                Do While iPos < bAll.Length
                    Dim iEnd As Integer = Array.IndexOf(bAll, CByte(10), iPos)
                    If iEnd < 0 Then iEnd = bAll.Length
                    Dim iLen As Integer = iEnd - iPos - If(iEnd > iPos AndAlso bAll(iEnd - 1) = 13, 1, 0)
                    Dim sFld(lstWidth.Count - 1) As String
                    Dim iOff As Integer = 0
                    For iCol As Integer = 0 To lstWidth.Count - 1
                        Dim iSize As Integer = Math.Max(0, Math.Min(lstWidth(iCol), iLen - iOff))
                        sFld(iCol) = oEnc.GetString(bAll, iPos + iOff, iSize).TrimEnd(" "c)
                        iOff += iSize
                    Next
                    If iLen > 0 Then lstRows.Add(sFld)
                    iPos = iEnd + 1
                Loop
                Return MakeTable(lstRows, bHdr, lstCols)
            End If

            Using oPrs As New TextFieldParser(sFile, oEnc)
                Select Case True
                    Case sFmt.ToUpper = "TABDELIMITED" : oPrs.SetDelimiters(vbTab)
                    Case sFmt.ToUpper.StartsWith("DELIMITED(") : oPrs.SetDelimiters(sFmt.Substring(10).TrimEnd(")"c).Trim(""""c))
                    Case Else : oPrs.SetDelimiters(",")
                End Select
                oPrs.HasFieldsEnclosedInQuotes = True
                Do Until oPrs.EndOfData
                    lstRows.Add(oPrs.ReadFields())
                Loop
            End Using
            Return MakeTable(lstRows, bHdr, lstCols)
        End Function

        ' *** HTML Import: ページの表の <tr> ごとに <th>/<td> を列にする
        Private Function ReadHtml(ByVal h_sFile As String, ByVal h_bHdr As Boolean) As DataTable
            Dim bAll() As Byte = File.ReadAllBytes(CnvPath(h_sFile))
            Dim sHtml As String
            Try
                sHtml = New UTF8Encoding(False, True).GetString(bAll)
            Catch ex As DecoderFallbackException
                sHtml = Encoding.GetEncoding("shift_jis").GetString(bAll)
            End Try
            Dim lstRows As New List(Of String())
            ' The table name is ignored and every row on the page is read, across all tables,
            ' whereas Jet imports only the named table.
            For Each oTr As Match In Regex.Matches(sHtml, "<tr[^>]*>(.*?)</tr>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                lstRows.Add(Regex.Matches(oTr.Groups(1).Value, "<t[hd][^>]*>(.*?)</t[hd]>", RegexOptions.IgnoreCase Or RegexOptions.Singleline) _
                    .Cast(Of Match).Select(Function(c) Net.WebUtility.HtmlDecode(Regex.Replace(c.Groups(1).Value, "<[^>]*>", "")).Trim).ToArray)
            Next
            Return MakeTable(lstRows, h_bHdr)
        End Function

        ' *** Excel 8.0: .xls のシートを NPOI で読む
        Private Function ReadExcel(ByVal h_sFile As String, ByVal h_sSheet As String, ByVal h_bHdr As Boolean) As DataTable
            Dim lstRows As New List(Of String())
            Using oStrm As New FileStream(CnvPath(h_sFile), FileMode.Open, FileAccess.Read)
                Dim oSheet As NPOI.SS.UserModel.ISheet = New NPOI.HSSF.UserModel.HSSFWorkbook(oStrm).GetSheet(h_sSheet)
                If oSheet Is Nothing Then Throw New InvalidOperationException("Jet 代替部品: シート " & h_sSheet & " がありません。")
                Dim oFmt As New NPOI.SS.UserModel.DataFormatter(Globalization.CultureInfo.InvariantCulture)
                For iRow As Integer = 0 To oSheet.LastRowNum
                    Dim oRow As NPOI.SS.UserModel.IRow = oSheet.GetRow(iRow)
                    If oRow Is Nothing Then Continue For
                    lstRows.Add(Enumerable.Range(0, Math.Max(0, CInt(oRow.LastCellNum))).Select(Function(c) oFmt.FormatCellValue(oRow.GetCell(c))).ToArray)
                Next
            End Using
            Return MakeTable(lstRows, h_bHdr)
        End Function

    End Class

End Namespace
