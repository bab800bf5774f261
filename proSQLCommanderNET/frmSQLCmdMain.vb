' Main SQL entry window: the user connects, types or selects SQL in txtSQL, and runs it against
' the connection held by g_clsConData. Connection state lives in the shared ConnectionStatus value
' (0 means the connect dialog is due, -1 not connected, 1 connected). The Activated handler turns
' that value into button text and enabled states. cmdExec_Click sends SELECT results to the
' frmSQLCmdData grid and reports row counts for other statements. Keyboard shortcuts are handled
' in KeyDown and then suppressed in KeyPress through p_iKeyCan.
Imports System.Windows.Forms

Public Class frmSQLCmdMain
    ''' <summary>
    ''' Set to 1 by any shortcut that KeyDown acts on, so that the next KeyPress swallows the
    ''' character the same keystroke would otherwise produce. It is cleared again when that KeyPress
    ''' arrives.
    ''' </summary>
    Dim p_iKeyCan As Short = 0                          '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される

    Private Sub cmdCon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCon.Click
        Dim sBtn As String

        ' The button caption doubles as the state flag: "接続" (connect) or "切断" (disconnect). Any
        ' other caption does nothing.
        sBtn = cmdCon.Text
        If sBtn = "接続" Then
            ' Status 0 makes the Activated handler open the connect dialog modally, so connecting
            ' happens inside that call.
            ConnectionStatus = 0
            frmSQLCmdMain_Activated(Me, New System.EventArgs())
        ElseIf sBtn = "切断" Then
            ' The SQL list is written to the file beside the executable before the connection is
            ' closed.
            UpdSqlList(My.Application.Info.DirectoryPath & "\" & CON_LST_FILE)
            ConOff()
            ConnectionStatus = -1
            ' Re-run Activated with status -1 so the buttons switch back to the not-connected
            ' layout.
            frmSQLCmdMain_Activated(Me, New System.EventArgs())
            lblMess.Text = "切断しました。"
            Me.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString()
            cmdEnd.Focus()
        End If
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    Private Sub cmdExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExec.Click
        ' Any runtime error in this handler jumps to the label at the end and is shown in lblMess
        ' instead of being raised.
        On Error GoTo cmdExec_Click_Error

        Dim sSQL As String
        Dim iLen As Integer

        ' These modes take the SQL from the connection object, not from the text box.
        If g_clsConData.ptyConMode = DBconMode.ChkCHR Or g_clsConData.ptyConMode = DBconMode.ChkCHRComp Then          '>>>1.0.2.0 コマンドライン実行対応('140:SQL指定 '141:SQLFile指定)
            sSQL = g_clsConData.ptySqlCommand
        Else
            ' A non-empty selection runs only the selected text, so one statement can be picked
            ' out of a longer script.
            iLen = txtSQL.SelectionLength
            If iLen > 0 Then
                sSQL = Trim(txtSQL.SelectedText)
            Else
                sSQL = Trim(txtSQL.Text)
            End If
        End If

        ' Empty SQL returns before the "querying" message is shown, so lblMess keeps its previous
        ' text.
        If sSQL = "" Then  '>>>1.0.0.6
            Exit Sub
        End If
        lblMess.Text = IIf((g_iConMode = 0), "データベース", "ファイルデータ") & "に問合せ中です．．．"
        ' DoEvents lets the label repaint before a possibly long query blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        ' Conversion happens before the mode is detected, so GetSQLModeNo and GetTblName both see
        ' the converted text.
        sSQL = CnvSQLString(sSQL)

        ' SQL---------------------------------------
        g_iCmdMode = g_clsConData.GetSQLModeNo(sSQL)

        g_sTblName = GetTblName(sSQL)

        ' Only mode 1 (SELECT) fills a DataSet and opens the grid. Every other mode runs
        ' ExeOdbcCmd and reports ptyRecordCount, and those branches differ only in the failure
        ' text.
        Select Case g_iCmdMode
            Case 1       ' SELECT
                g_clsConData.ptySqlCommand = sSQL
                If Not g_clsConData.ChkAllPropaty() Then
                    lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                If Not g_clsConData.GetDataSet(False) Then
                    lblMess.Text = "データ接続に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                ' A successful GetDataSet can still leave ptyDatSet as Nothing. In that case
                ' nothing is shown and lblMess keeps the "querying" text.
                If g_clsConData.ptyDatSet Is Nothing Then
                    '何もしない
                Else
                    g_RecMax = g_clsConData.ptyDatSet.Tables(0).Rows.Count
                    g_FldMax = g_clsConData.ptyDatSet.Tables(0).Columns.Count

                    If g_clsConData.ptyDatSet.Tables(0).Rows.Count > 0 Then
                        frmSQLCmdData.grdData.DataSource = g_clsConData.ptyDatSet.Tables(0)
                        frmSQLCmdData.grdData.Refresh()
                        ResultDataSet = g_clsConData.ptyDatSet
                        ' The record size is taken from the first field's g_iFldSizN, so this
                        ' relies on the result having at least one column.
                        g_RecSze = CShort(g_clsConData.g_fldInfo(0).g_iFldSizN)
                        lblMess.Text = g_RecMax & "行 が選択されました。"
                        frmSQLCmdData.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /[" & sSQL & "]"
                        ' The grid window is modal, so this handler does not return until the user
                        ' closes it.
                        frmSQLCmdData.ShowDialog()
                    Else
                        lblMess.Text = "データが選択されませんでした。"
                    End If
                End If

            Case 2      ' INSERT
                g_clsConData.ptySqlCommand = sSQL
                If Not g_clsConData.ChkAllPropaty() Then
                    lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                If Not g_clsConData.ExeOdbcCmd() Then
                    lblMess.Text = "ＳＱＬ発行に失敗しました。-Insert /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                ' The trailer appends Err.Number, plus ErrorToString text after a colon only when
                ' that text is non-empty. After a clean run it shows the number with no text.
                lblMess.Text = g_clsConData.ptyRecordCount & "行 が正常に" & g_clsConData.GetSQLModeName(g_clsConData.GetSQLModeNo(sSQL)) & "されました。" & " /" & Err.Number & IIf(ErrorToString() = "", "", "：") & ErrorToString()

            Case 3      ' UPDATE
                g_clsConData.ptySqlCommand = sSQL
                If Not g_clsConData.ChkAllPropaty() Then
                    lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                If Not g_clsConData.ExeOdbcCmd() Then
                    lblMess.Text = "ＳＱＬ発行に失敗しました。-Update /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                lblMess.Text = g_clsConData.ptyRecordCount & "行 が正常に" & g_clsConData.GetSQLModeName(g_clsConData.GetSQLModeNo(sSQL)) & "されました。" & " /" & Err.Number & IIf(ErrorToString() = "", "", "：") & ErrorToString()

            Case 4      ' DELETE
                g_clsConData.ptySqlCommand = sSQL
                If Not g_clsConData.ChkAllPropaty() Then
                    lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                If Not g_clsConData.ExeOdbcCmd() Then
                    lblMess.Text = "ＳＱＬ発行に失敗しました。-Delete /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                lblMess.Text = g_clsConData.ptyRecordCount & "行 が正常に" & g_clsConData.GetSQLModeName(g_clsConData.GetSQLModeNo(sSQL)) & "されました。" & " /" & Err.Number & IIf(ErrorToString() = "", "", "：") & ErrorToString()

            Case Else
                g_clsConData.ptySqlCommand = sSQL
                If Not g_clsConData.ChkAllPropaty() Then
                    lblMess.Text = "コネクト設定に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If

                If Not g_clsConData.ExeOdbcCmd() Then
                    lblMess.Text = "ＳＱＬ発行に失敗しました。 /" & g_clsConData.ptyErrMess
                    Exit Sub
                End If
                lblMess.Text = g_clsConData.ptyRecordCount & "行 が正常に" & g_clsConData.GetSQLModeName(g_clsConData.GetSQLModeNo(sSQL)) & "されました。" & " /" & Err.Number & IIf(ErrorToString() = "", "", "：") & ErrorToString()
        End Select

        Exit Sub

cmdExec_Click_Error:
        lblMess.Text = "エラーが発生しました。 /" & Err.Number & IIf(ErrorToString() = "", "", "：") & ErrorToString()
    End Sub


    Private Sub frmSQLCmdMain_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Select Case ConnectionStatus
            ' After the modal dialog closes, the handler re-runs itself only if the status
            ' changed. This avoids endless recursion when the dialog leaves it at 0.
            Case 0
                ' 接続フォーム表示
                frmSQLCmdCon.ShowDialog()
                ' Mono raises no Activated when the dialog closes: set the buttons for the new status here.
                If ConnectionStatus <> 0 Then frmSQLCmdMain_Activated(sender, e)

            Case -1
                ' 未接続
                cmdCon.Text = "接続"
                cmdCon.Enabled = True
                cmdExec.Enabled = False
                cmdEnd.Enabled = True

            Case 1
                ' 接続
                cmdCon.Text = "切断"
                cmdCon.Enabled = True
                cmdExec.Enabled = True
                ' End is disabled while connected, and FormClosing relies on that to refuse
                ' closing until the user disconnects.
                cmdEnd.Enabled = False
        End Select
    End Sub

    Private Sub frmSQLCmdMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' An execute button captioned "中止" means a run is in progress, so closing is cancelled.
        If cmdExec.Text = "中止" Then
            e.Cancel = True
            MsgBox("実行中のため終了できません", MsgBoxStyle.Exclamation, "警告")
        Else
            If cmdEnd.Enabled = False Then
                e.Cancel = True
                MsgBox("接続中のため終了できません", MsgBoxStyle.Exclamation, "警告")
            End If
        End If
    End Sub

    Private Sub frmSQLCmdMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        p_iKeyCan = 0       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
        ' Calls the layout routine once so the controls are placed for the initial size.
        frmSQLCmdMain_Resize(sender, e)     'Mono: 拡大縮小の後に一度配置する
    End Sub

    Private Sub frmSQLCmdMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' All offsets are measured from the bottom and right edges so the controls follow
        ' resizing. For example, with height 400 the text box is 318 high, lblMess sits at 333 and
        ' the buttons at 341.
        txtSQL.Height = Me.Height - 82
        lblMess.Top = Me.Height - 67
        cmdCon.Top = Me.Height - 59
        cmdExec.Top = Me.Height - 59
        cmdEnd.Top = Me.Height - 59

        txtSQL.Width = Me.Width - 25
        lblMess.Width = Me.Width - 289
        ' The buttons are 88 pixels apart, all measured from the right edge. With width 600 they
        ' sit at 326, 414 and 502, and lblMess is 311 wide.
        cmdCon.Left = Me.Width - 274
        cmdExec.Left = Me.Width - 186
        cmdEnd.Left = Me.Width - 98
    End Sub

    Private Sub frmSQLCmdMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        '>>>1.0.0.6
        Select Case True
            Case e.Control
                Select Case e.KeyCode
                    Case Keys.Enter
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        If cmdExec.Enabled Then
                            ' Ctrl+Enter goes through the same handler as the button, but only
                            ' while the button is enabled, which means only while connected.
                            cmdExec_Click(cmdExec, New System.EventArgs())
                        Else
                            lblMess.Text = "接続されていません。"
                        End If

                    Case Keys.F
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        ' Ctrl+F passes the last result DataSet and inserts its field list into
                        ' the editor.
                        PutTblFldList(txtSQL, g_clsConData.ptyDatSet, "")

                    Case Keys.T
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        ' Ctrl+T depends on g_iConMode. Mode 0 inserts a table list, mode 1
                        ' inserts the literal "@FILE", and other modes do nothing.
                        Select Case g_iConMode
                            Case 0
                                PutTblTblList(txtSQL, "")
                            Case 1
                                SetInsTextBox(txtSQL, "@FILE")
                            Case Else
                        End Select

                    Case Keys.S
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        frmSQLCmdSet.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /セットアップ"
                        frmSQLCmdSet.lblMess.Text = ""
                        frmSQLCmdSet.ShowDialog()

                    Case Keys.A
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        txtSQL.SelectionStart = 0
                        txtSQL.SelectionLength = txtSQL.TextLength

                    ' Copy, cut and paste leave p_iKeyCan at 0, so the text box still processes
                    ' them normally.
                    Case Keys.C, Keys.X, Keys.V     '>>>1.0.2.5
                        ' 何もしない

                    Case Keys.B
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        If txtSQL.SelectionLength > 0 Then
                            ' Ctrl+B replaces only the selection with the result of CnvSQLComment.
                            ' With nothing selected it does nothing, though the KeyPress that
                            ' follows is still swallowed.
                            txtSQL.SelectedText = CnvSQLComment(txtSQL.SelectedText, 0)      '>>>1.0.1.0
                        End If
                End Select

            Case e.Shift

            Case e.Alt

            Case Else
                Select Case e.KeyCode
                    Case Keys.Escape
                        p_iKeyCan = 1       '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
                        ' Escape toggles the connection through the button handler: it connects
                        ' when the caption reads connect and disconnects when connected.
                        cmdCon_Click(cmdCon, New System.EventArgs())
                End Select
        End Select
    End Sub

    Private Sub frmSQLCmdMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress     '>>>1.0.1.8 Cr_SQLdmiを右クッリクすると選択範囲が解除される
        ' The flag is cleared on first use, so exactly one KeyPress per handled shortcut is
        ' suppressed.
        If p_iKeyCan = 1 Then
            p_iKeyCan = 0
            e.Handled = True
        End If
    End Sub
End Class
