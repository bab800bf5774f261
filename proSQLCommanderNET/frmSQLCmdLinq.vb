' Lets the user type a query against the first table of the shared dataset, rewrites its SQL-style
' operators into C#-style ones, runs it through LinqData.GetLinqData and shows the rows in the
' data form's grid. cmdExec_Click drives the flow: it reads the selected or whole text, passes it
' through CnvSQLString and then CnvLnqSQL, and binds either the full table (empty query) or the
' filtered, sorted result, setting UseLinqSql to match. Error text returned by the run is
' reformatted by CnvCmpMSG into position-tagged lines. KeyDown and KeyPress share p_iKeyCan so
' that a handled shortcut does not also type a character.
Imports proSQLCommander.NET.modSQLCmd
Imports System.Data
Imports System.Linq

Public Class frmSQLCmdLinq

    ''' <summary>
    ''' Set to 1 by KeyDown when it handles a key; the next KeyPress swallows that character and
    ''' clears the flag back to 0.
    ''' </summary>
    Private p_iKeyCan As Int16 = 0

    Private Sub cmdExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExec.Click

        Dim oDv     As DataView
        Dim iCnt    As Integer
        Dim sSQL    As String = ""

        Dim sError As String
        Dim sPath   As String

        ' Path of creLnqData.dll in the executable's folder, passed to GetLinqData on each run.
        sPath = My.Application.Info.DirectoryPath & "\" & "creLnqData.dll"

        sError = ""

        Try
            '実行ＳＱＬ文の取り出し
            If txtSQL.SelectionLength > 0 Then
                ' A selection takes precedence, so one query can be run out of a longer text.
                sSQL = Trim(txtSQL.SelectedText)
            Else
                sSQL = Trim(txtSQL.Text)
            End If

            '実行可能ＳＱＬ文の整形
            sSQL = CnvSQLString(sSQL)
            sSQL = CnvLnqSQL(sSQL)

            ' An empty query after conversion acts as a reset: the unfiltered first table is
            ' rebound and UseLinqSql is cleared.
            If sSQL = "" Then

                oDv = New DataView(g_clsConData.ptyDatSet.Tables(0))

                frmSQLCmdData.grdData.ClearSelection()
                frmSQLCmdData.grdData.DataSource = oDv
                frmSQLCmdData.grdData.Refresh()

                UseLinqSql = False

            Else

                lblMess.Text = "ＬＩＮＱ実行中です．．．"

                LinqRows = LinqData.GetLinqData(sSQL, g_clsConData.ptyDatSet.Tables(0), sPath, sError)

                ' The label shows the run's error text before the rows are checked, so compiler
                ' messages stay visible when nothing is returned.
                lblMess.Text = CnvCmpMSG(sError)

                If Not LinqRows Is Nothing Then

                    ' CopyToDataTable throws when there are no rows, which ends in the Catch below,
                    ' so the no-data message only appears when the filter removes every row.
                    oDv = New DataView(LinqRows.CopyToDataTable)

                    ' The global filter and sort apply to the copied result; an empty string
                    ' becomes Nothing, so no filter or sort is set.
                    oDv.RowFilter = IIf(g_sFilter = "", Nothing, g_sFilter)
                    oDv.Sort = IIf(g_sSorter = "", Nothing, g_sSorter)

                    'データセット件数の取り出し
                    iCnt = oDv.Count

                    If iCnt > 0 Then

                        frmSQLCmdData.grdData.ClearSelection()
                        frmSQLCmdData.grdData.DataSource = oDv
                        frmSQLCmdData.grdData.Refresh()

                        lblMess.Text = iCnt & "件のデータがＬＩＮＱ抽出されました。"
                        frmSQLCmdData.txtMess.Text = iCnt & "件のデータがＬＩＮＱ抽出されました。"

                        UseLinqSql = True

                        ' The form closes only after a non-empty result is bound; on zero rows or
                        ' an error it stays open for editing.
                        Me.Close()

                    Else

                        lblMess.Text = "ＬＩＮＱ抽出されたデータはありませんでした。"

                    End If

                End If

            End If

        Catch ex As Exception
            lblMess.Text = "ＬＩＮＱ抽出に失敗しました。" & " /" & ex.Message
        Finally
            ' Only the local reference is dropped; the grid keeps its bound view.
            oDv = Nothing
        End Try

    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click

        '画面のクローズ
        Me.Close()

    End Sub

    Private Function CnvLnqSQL(ByVal h_sSQL As String) As String

        Dim sSQL As String

        sSQL = h_sSQL

        ' Line breaks become spaces first, so an operator at a line start or end is space-flanked
        ' and caught below.
        sSQL = Replace(sSQL, vbCrLf, " ")

        sSQL = Replace(sSQL, "@DATA", "tblData.AsEnumerable()")

        ' Only operators with one space on each side are rewritten, so 'x=1' stays as typed; 'a =
        ' 1 And b <> 2' becomes 'a == 1 && b != 2'.
        sSQL = Replace(sSQL, " = ", " == ") '比較演算子
        sSQL = Replace(sSQL, " <> ", " != ")

        ' Only the lower, capitalised and upper case spellings of and/or are mapped.
        sSQL = Replace(sSQL, " and ", " && ") '論理演算子
        sSQL = Replace(sSQL, " or ", " || ")
        sSQL = Replace(sSQL, " And ", " && ")
        sSQL = Replace(sSQL, " Or ", " || ")
        sSQL = Replace(sSQL, " AND ", " && ")
        sSQL = Replace(sSQL, " OR ", " || ")

        CnvLnqSQL = sSQL

    End Function

    ''' <summary>
    ''' Turns each compiler message line that contains ') : error ' into an '(line:col) ERR:' form,
    ''' shifting the reported line and column by fixed amounts; other lines pass through. Every line
    ''' ends with vbCrLf.
    ''' </summary>
    Private Function CnvCmpMSG(ByVal h_sMess As String) As String

        Dim sMsg() As String
        Dim msgText As String

        Dim i As Integer
        Dim iMsgPos As Integer
        Dim iLine As Integer
        Dim iCol As Integer
        Dim yStr As String
        Dim ErrPos As Integer

        sMsg = Split(h_sMess, vbCrLf)

        msgText = ""

        i = 0
        iMsgPos = 0
        iLine = 0
        iCol = 0
        ErrPos = 0

        yStr = ""
        For i = 1 To sMsg.Count

            ' InStr gives 0 when the marker is missing, so iMsgPos becomes 10 and the test below
            ' passes the line through unchanged.
            iMsgPos = InStr(sMsg(i - 1), ") : error ") + 10

            If iMsgPos - 10 > 0 Then

                'エラー位置を求める
                yStr = sMsg(i - 1).Trim

                '求められたエラー位置を','区切りで切り出す
                yStr = Mid(yStr, InStr(yStr, ".cs("))
                ' For 'q.cs(20,30) : error CS1002: x', these steps give ',   20,30, : error
                ' CS1002: x', so the fields at index 1 and 2 are 20 and 30, which become 5 and 6.
                yStr = Replace(yStr, ".cs(", ",   ")
                yStr = Replace(yStr, ") : ", ", : ")

                If iLine = 0 Then

                    '１回目の処理
                    iLine = CInt(Split(yStr, ",")(1)) - 15
                    iCol = CInt(Split(yStr, ",")(2)) - 24

                Else
                    '2回目以降の処理
                    iLine = CInt(Split(yStr, ",")(1)) - 15
                    iCol = CInt(Split(yStr, ",")(2)) - 24

                End If

                ErrPos = ErrPos + (iCol + 2)

                ' The example line becomes '(005:006) ERR:CS1002: x', the text after ') : error '.
                msgText = msgText & Format(iLine, "(000:") & Format(iCol, "000) ERR:") & Mid(sMsg(i - 1), iMsgPos) & vbCrLf

            Else

                msgText = msgText & sMsg(i - 1) & vbCrLf

            End If

        Next i

        Return msgText

    End Function


    ''' <summary>
    ''' Selects the one character at h_iStartLen when the text is at least that long; any exception
    ''' from the selection is ignored.
    ''' </summary>
    Private Sub SetCell(ByRef h_txtObj As TextBox, ByVal h_iStartLen As Integer)

        Try
            If h_txtObj.TextLength >= h_iStartLen Then

                h_txtObj.SelectionStart = h_iStartLen
                h_txtObj.SelectionLength = 1

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Binds any non-Nothing object to the data grid and returns True in every case.
    ''' </summary>
    Private Function SetDataReSet(ByVal h_oLnq As Object) As Boolean

        If Not h_oLnq Is Nothing Then

            frmSQLCmdData.grdData.DataSource = h_oLnq
            frmSQLCmdData.grdData.Refresh()

        End If

        Return True

    End Function

    Private Function GetFldName(ByVal h_sLnqSQL As String) As String

        Dim sFldName As String = ""
        Dim sLnqSQL As String
        Dim sAryFldLst() As String = Nothing

        sLnqSQL = h_sLnqSQL

        sLnqSQL = Mid(sLnqSQL, InStr(sLnqSQL, "from") + 4).Trim

        sAryFldLst = Split(sLnqSQL, " ")

        If sAryFldLst.Count > 0 Then

            sFldName = sAryFldLst(0).Trim

        Else

            sFldName = "?"

        End If

        Return sFldName

    End Function

    Private Sub frmSQLCmdLinq_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Select Case True takes the first true case, so Ctrl combined with Shift or Alt is still
        ' handled as a Ctrl shortcut.
        Select Case True
            Case e.Control
                '編集モードの場合
                '
                '制御キーが押された場合に、各編集キーの処理

                Select Case e.KeyCode

                    Case Keys.Enter
                        '実行キー
                        p_iKeyCan = 1
                        cmdExec_Click(sender, e)

                    Case Keys.F
                        'フィールドリスト出力
                        p_iKeyCan = 1
                        ' The word after 'from' in the whole text is passed as the name for the
                        ' field list.
                        PutTblFldList(txtSQL, g_clsConData.ptyDatSet, GetFldName(txtSQL.Text.Trim))

                    Case Keys.T
                        'テーブルスタートリスト出力
                        p_iKeyCan = 1
                        ' Inserts the @DATA token, which CnvLnqSQL later expands to
                        ' tblData.AsEnumerable().
                        SetInsTextBox(txtSQL, "@DATA")

                    Case Keys.A
                        'ALL SELECT
                        p_iKeyCan = 1
                        txtSQL.SelectionStart = 0
                        txtSQL.SelectionLength = txtSQL.TextLength

                    ' No flag is set, so the text box keeps its own copy, cut and paste handling.
                    Case Keys.C, Keys.X, Keys.V
                        'COPY,CUT,PASTE
                        '処理代替なし

                    Case Keys.B
                        p_iKeyCan = 1
                        '選択文字列のコメント化
                        If txtSQL.SelectionLength > 0 Then
                            txtSQL.SelectedText = CnvSQLComment(txtSQL.SelectedText, 0)
                        End If

                End Select

            Case e.Shift, e.Alt
                '処理代替なし

            Case Else
                '制御キーが押されていない場合のキー処理

                Select Case e.KeyCode
                    ' Escape closes the form through the same path as the End button.
                    Case Keys.Escape
                        p_iKeyCan = 1
                        cmdEnd_Click(sender, e)

                End Select

        End Select

    End Sub

    Private Sub frmSQLCmdLinq_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If p_iKeyCan = 1 Then
            p_iKeyCan = 0
            e.Handled = True
        End If

    End Sub

    Private Sub frmSQLCmdLinq_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '画面読込処理

        txtSQL.Text = txtSQL.Text.Trim
        txtSQL.SelectionStart = txtSQL.Text.Length
        txtSQL.SelectionLength = 0

        p_iKeyCan = 0
        frmSQLCmdLinq_Resize(sender, e)     'Mono: 拡大縮小の後に一度配置する

    End Sub

    Private Sub frmSQLCmdLinq_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Fixed pixel offsets keep the text box filling the form and pin the label and buttons to
        ' the bottom and right edges at any size.
        txtSQL.Height = Me.Height - 82
        lblMess.Top = Me.Height - 67
        cmdExec.Top = Me.Height - 59
        cmdEnd.Top = Me.Height - 59

        txtSQL.Width = Me.Width - 25
        lblMess.Width = Me.Width - 289
        cmdExec.Left = Me.Width - 186
        cmdEnd.Left = Me.Width - 98

    End Sub

End Class
