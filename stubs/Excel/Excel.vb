' 代替部品 (stub): Excel.Application の代わり。COM も Excel も無い環境で、
' CreateObject("Excel.Application") がこのクラスを作る (ProgId)。呼び出し側
' (modSQLCmd.GetSheetName, clsExpData.PutExpXls) が遅延バインドで使うメンバーだけを持ち、
' 実際の .xls の読み書きは NPOI が行う。
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

<ProgId("Excel.Application")>
Public Class Application
    Public Property DisplayAlerts As Boolean = True
    Public Property Visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks

    Public ReadOnly Property Application As Application
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Quit does nothing in this stub, while Excel ends its application.
    ''' </summary>
    Public Sub Quit()
    End Sub
End Class

Public Class Workbooks
    ''' <summary>既存の .xls を開く。</summary>
    Public Function Open(ByVal Filename As String) As Workbook
        Using oStrm As New FileStream(Filename.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Open, FileAccess.Read)
            Return New Workbook(New HSSFWorkbook(oStrm))
        End Using
    End Function

    ''' <summary>シートが1枚の新しいブック。</summary>
    Public Function Add() As Workbook
        Dim oBook As New HSSFWorkbook
        oBook.CreateSheet("Sheet1")
        Return New Workbook(oBook)
    End Function

    Public Sub Close()
    End Sub
End Class

Public Class Workbook
    Private ReadOnly oBook As HSSFWorkbook

    Public Sub New(ByVal h_oBook As HSSFWorkbook)
        oBook = h_oBook
    End Sub

    ''' <summary>i 番目 (1 から) のシート</summary>
    Public Function Worksheets(ByVal Index As Integer) As Worksheet
        Return New Worksheet(oBook.GetSheetAt(Index - 1))
    End Function

    Public ReadOnly Property Sheets As Sheets
        Get
            Return New Sheets(Me)
        End Get
    End Property

    ''' <summary>
    ''' This always writes the binary .xls format, whatever the file name's extension. It replaces
    ''' an existing file without asking, whatever DisplayAlerts says.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As String)
        Using oStrm As New FileStream(Filename.Replace("\"c, Path.DirectorySeparatorChar), FileMode.Create, FileAccess.Write)
            oBook.Write(oStrm)
        End Using
    End Sub

    ''' <summary>
    ''' Close neither saves nor prompts in this stub, so unsaved changes are dropped. Excel can
    ''' prompt about unsaved changes.
    ''' </summary>
    Public Sub Close()
    End Sub
End Class

Public Class Sheets
    Private ReadOnly oBook As Workbook

    Public Sub New(ByVal h_oBook As Workbook)
        oBook = h_oBook
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Worksheet
        Get
            Return oBook.Worksheets(Index)
        End Get
    End Property
End Class

Public Class Worksheet
    Private ReadOnly oSheet As ISheet

    Public Sub New(ByVal h_oSheet As ISheet)
        oSheet = h_oSheet
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return oSheet.SheetName
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(oSheet, 1, 1)
        End Get
    End Property

    ''' <summary>"A1" 形式の番地のセル</summary>
    Public Function Range(ByVal Cell As String) As Range
        Dim oRef As New NPOI.SS.Util.CellReference(Cell)
        Return New Range(oSheet, oRef.Row + 1, oRef.Col + 1)
    End Function
End Class

Public Class Range
    Private ReadOnly oSheet As ISheet
    Private ReadOnly iRow As Integer
    Private ReadOnly iCol As Integer

    Public Sub New(ByVal h_oSheet As ISheet, ByVal h_iRow As Integer, ByVal h_iCol As Integer)
        oSheet = h_oSheet
        iRow = h_iRow
        iCol = h_iCol
    End Sub

    ''' <summary>行・列 (1 から) のセル</summary>
    Default Public ReadOnly Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Get
            Return New Range(oSheet, iRow + RowIndex - 1, iCol + ColumnIndex - 1)
        End Get
    End Property

    ''' <summary>数値は数値のセル、それ以外は文字列のセル</summary>
    Public Property Value As Object
        Get
            Dim oCell As ICell = oSheet.GetRow(iRow - 1)?.GetCell(iCol - 1)
            If oCell Is Nothing Then Return Nothing
            If oCell.CellType = CellType.Numeric Then Return oCell.NumericCellValue
            Return oCell.StringCellValue
        End Get
        Set(ByVal h_oValue As Object)
            Dim oRow As IRow = If(oSheet.GetRow(iRow - 1), oSheet.CreateRow(iRow - 1))
            Dim oCell As ICell = oRow.CreateCell(iCol - 1)
            If TypeOf h_oValue Is String OrElse h_oValue Is Nothing Then
                oCell.SetCellValue(CStr(h_oValue))
            Else
                oCell.SetCellValue(Convert.ToDouble(h_oValue))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Select is empty in this stub, while in Excel it changes the selection.
    ''' </summary>
    Public Sub [Select]()
    End Sub
End Class
