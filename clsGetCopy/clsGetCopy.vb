Option Explicit On

Imports System.IO
Imports System.Text

''' <summary>
''' COBOL のコピー句を読んで、基本項目(PIC 句のある項目)ごとの名前・属性・バイト長を
''' g_cpyInfo に作る。集団項目(PIC 句なし)は項目にならない。結果とエラーは ptyErrMess に置き、
''' 例外は上げない。
''' </summary>
Public Class clsGetCopy

    ' *********************************************************************************
    ' **  機能      :コピー句項目情報作成クラス
    ' *********************************************************************************

    ' ***   基本項目の情報
    Structure g_typCpyInfo
        Dim g_sFldName As String        ' 項目名
        ''' <summary>
        ''' The value is set only by GetPicSize. clsCreSche writes Integer only for "9" and Char for
        ''' the other three.
        ''' </summary>
        Dim g_sFldTypX As String        ' 属性 X:文字 N:日本語 9:数字 P:パック/バイナリ
        ''' <summary>
        ''' This is the storage size in bytes, not the digit count. For example, N(4) is 8 and S9(7)
        ''' COMP-3 is 4.
        ''' </summary>
        Dim g_iFldSize As Integer       ' バイト長
    End Structure

    ''' <summary>
    ''' 1 から項目数までを使う。0 番は使わない。
    ''' </summary>
    Public g_cpyInfo() As g_typCpyInfo

    Private Const ECD_STR As String = "shift_jis"

    Private clsCmnFile As clsCmnFile.clsCmnFile

    Private sCpyFile As String               ' ***   コピー句ファイル名称
    Private sErrMess As String               ' ***   エラーメッセージ

    Public Sub New()
        clsCmnFile = New clsCmnFile.clsCmnFile
        Call Clear()
    End Sub

    Public Property ptyCpyFile() As String
        Get
            ptyCpyFile = sCpyFile
        End Get
        Set(ByVal h_sValue As String)
            sCpyFile = h_sValue
        End Set
    End Property

    Public ReadOnly Property ptyErrMess() As String
        Get
            ptyErrMess = sErrMess
        End Get
    End Property

    ' *********************************************************************************************
    ' ***   Public Sub Clear()      項目情報を空にする
    ' *********************************************************************************************
    Public Sub Clear()
        ' ReDim (0) leaves only the unused slot 0, so UBound is 0 and loops from 1 run zero times.
        ReDim g_cpyInfo(0)
        sErrMess = ""
    End Sub

    ' *********************************************************************************************
    ' ***   Public Function ChkAllPropaty() As Boolean      コピー句ファイルの有無
    ' *********************************************************************************************
    Public Function ChkAllPropaty() As Boolean
        If Trim(sCpyFile) = "" Then
            sErrMess = "コピー句ファイルが指定されていません。"
            Exit Function
        End If
        If clsCmnFile.ChkFNFile(sCpyFile) = False Then
            sErrMess = "指定されたコピー句ファイルが見つかりません。 /" & sCpyFile
            Exit Function
        End If
        Return True
    End Function

    ' *********************************************************************************************
    ' ***   Public Function GetCpyInfo() As Boolean
    ' ***
    ' ***   機能        : コピー句を読み、基本項目を g_cpyInfo(1..n) に設定する。
    ' ***                 1-6桁は一連番号、7桁目 "*" "/" は注記行、8-72桁が記述。
    ' ***                 記述はピリオドで終わる記述項目ごとに解析する。
    ' *********************************************************************************************
    Public Function GetCpyInfo() As Boolean
        Dim oEnc As Encoding = Encoding.GetEncoding(ECD_STR)
        Dim sbText As New StringBuilder
        Dim bLine() As Byte
        Dim iCnt As Integer = 0

        Try
            ' Clearing first means a failed read leaves no fields from the previous copy book.
            Call Clear()
            If ChkAllPropaty() = False Then Exit Function

            ' The copy book is read as Shift_JIS, and each line is turned back into bytes, because
            ' columns count bytes and a double-byte character fills two columns.
            For Each sLine As String In File.ReadAllLines(clsCmnFile.CnvFNFullPathName(sCpyFile, False), oEnc)
                bLine = oEnc.GetBytes(sLine)
                ' A line shorter than 8 bytes has nothing from column 8 on, and blank lines are
                ' skipped here too.
                If bLine.Length < 8 Then Continue For
                ' bLine(6) is column 7, the indicator column.
                If "*/".Contains(Chr(bLine(6))) Then Continue For
                ' Bytes from column 8 through at most column 72 are kept. For example, an 80-byte
                ' line gives 65 bytes. The leading space keeps a word that ends one line from
                ' joining the first word of the next line.
                sbText.Append(" " & oEnc.GetString(bLine, 7, Math.Min(bLine.Length, 72) - 7))
            Next

            ' 記述項目(ピリオド+空白で終わる)ごとに解析する
            For Each sStmt As String In (sbText.ToString & " ").Split(New String() {". "}, StringSplitOptions.RemoveEmptyEntries)
                ' Entries are split only on a period followed by a space. A point inside a picture
                ' such as 9(3).99 therefore stays in the entry, and the appended space lets the
                ' last period match. Words split on half-width and full-width spaces.
                Dim sWord() As String = sStmt.Split(New Char() {" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries)
                ' The level number must come first. For example, "05 CODE PIC X(5)" gives the
                ' words 05, CODE, PIC and X(5).
                If sWord.Length < 2 OrElse Not IsNumeric(sWord(0)) Then Continue For

                ' An entry with no name word, such as "05 PIC X(3)", keeps this default.
                Dim sName As String = "FILLER"
                Dim sPic As String = ""
                Dim sUsage As String = ""
                For iWrd As Integer = 1 To sWord.Length - 1
                    Select Case sWord(iWrd).ToUpper
                        Case "PIC", "PICTURE"
                            ' This handles "PIC IS X(5)": the index steps onto IS, so the next
                            ' word is taken as the picture.
                            If iWrd + 1 < sWord.Length AndAlso sWord(iWrd + 1).ToUpper = "IS" Then iWrd += 1
                            If iWrd + 1 < sWord.Length Then sPic = sWord(iWrd + 1).ToUpper
                            ' Stepping past the picture string keeps it from being read as a name
                            ' or a usage.
                            iWrd += 1
                        ' A usage word counts wherever it appears. In "USAGE IS COMP-3", the words
                        ' USAGE and IS fall to Case Else and are ignored after word 1.
                        Case "COMP-3", "COMPUTATIONAL-3", "PACKED-DECIMAL", "COMP", "COMPUTATIONAL", "COMP-4", "COMP-5", "BINARY"
                            sUsage = sWord(iWrd).ToUpper
                        Case Else
                            ' Only the word right after the level number becomes the name. If that
                            ' word is PIC, the name stays FILLER.
                            If iWrd = 1 Then sName = sWord(iWrd)
                    End Select
                Next
                ' Group items and level-88 condition names have no picture and get no slot.
                If sPic = "" Then Continue For              ' 集団項目・条件名

                iCnt += 1
                ' Preserve keeps the earlier slots while the array grows by one for each field.
                ReDim Preserve g_cpyInfo(iCnt)
                ' A FILLER is numbered by its slot, so a third field named FILLER becomes FILLER3
                ' and column names stay unique.
                If sName.ToUpper = "FILLER" Then sName = "FILLER" & CStr(iCnt)
                g_cpyInfo(iCnt).g_sFldName = sName
                Call GetPicSize(sPic, sUsage, g_cpyInfo(iCnt).g_sFldTypX, g_cpyInfo(iCnt).g_iFldSize)
            Next

            ' When no field is found, the function returns False, so a True result always comes
            ' with at least one slot.
            If iCnt = 0 Then
                sErrMess = "コピー句に項目がありません。 /" & sCpyFile
                Exit Function
            End If

            sErrMess = "コピー句の項目を" & CStr(iCnt) & "件取得しました。"
            Return True

        Catch
            sErrMess = "clsGetCopy.GetCpyInfo() でエラーが発生しました。" & vbCrLf & (Err.Description) & vbCrLf _
                    & vbCrLf & "Err:" & CStr(Err.Number) & "   " & CStr(Err.Erl) & "行目 /" & Err.Source
        End Try

    End Function

    ' *********************************************************************************************
    ' ***   Private Sub GetPicSize()
    ' ***
    ' ***   機能        : PIC 文字列と USAGE から属性とバイト長を求める。
    ' ***                 例: X(10)→X,10  S9(5)V99→9,7  999→9,3  N(4)→N,8  S9(7) COMP-3→P,4
    ' *********************************************************************************************
    Private Sub GetPicSize(ByVal h_sPic As String, ByVal h_sUsage As String, ByRef h_sTypX As String, ByRef h_iSize As Integer)
        Dim iPos As Integer = 1
        Dim iRep As Integer
        Dim sChr As String
        Dim iDigit As Integer = 0
        Dim bChar As Boolean = False
        Dim bWide As Boolean = False

        h_iSize = 0
        Do While iPos <= h_sPic.Length
            sChr = Mid(h_sPic, iPos, 1)
            iRep = 1
            ' A "(n)" after a character repeats it n times. iPos jumps to the ")", and the step at
            ' the end of the loop moves past it.
            If Mid(h_sPic, iPos + 1, 1) = "(" And InStr(iPos, h_sPic, ")") > 0 Then
                ' For "X(10)", the ")" is at 5, so the length is 5 - 1 - 2 = 2, which reads "10".
                iRep = CInt(Val(Mid(h_sPic, iPos + 2, InStr(iPos, h_sPic, ")") - iPos - 2)))
                iPos = InStr(iPos, h_sPic, ")")
            End If
            Select Case sChr
                Case "9"
                    iDigit += iRep
                    h_iSize += iRep
                ' The sign, implied point and scaling positions take no storage and add no digits.
                Case "S", "V", "P"
                Case "N", "G"
                    bWide = True
                    ' Double-byte characters take two bytes each, so N(4) gives 8.
                    h_iSize += iRep * 2
                Case Else                   ' X A ? と編集文字 Z * , . + - B 0 / など
                    bChar = True
                    h_iSize += iRep
            End Select
            iPos += 1
        Loop

        ' N wins over X, and X wins over 9. For example, "9(3)X" gives X with a size of 4.
        h_sTypX = IIf(bWide, "N", IIf(bChar, "X", "9"))
        ' A usage changes only an all-digit picture. COMP-3 on an X picture leaves it as text.
        If h_sTypX = "9" Then
            Select Case h_sUsage
                Case "COMP-3", "COMPUTATIONAL-3", "PACKED-DECIMAL"
                    h_sTypX = "P"
                    ' Two digits go in each byte, plus a sign half-byte. For example, S9(7) gives
                    ' 7 \ 2 + 1 = 4, and 9(6) gives 4.
                    h_iSize = iDigit \ 2 + 1
                Case "COMP", "COMPUTATIONAL", "COMP-4", "COMP-5", "BINARY"
                    h_sTypX = "P"
                    ' One to four digits take 2 bytes, five to nine take 4, and more take 8. For
                    ' example, S9(5) COMP gives 4.
                    h_iSize = IIf(iDigit <= 4, 2, IIf(iDigit <= 9, 4, 8))
            End Select
        End If
    End Sub

End Class
