' Edits the shared schema settings held in g_clsCreSche (header, format, fixed-length mode,
' character set, row count) through five combo boxes whose choices are fixed lists. On load,
' GetSchema fills each combo and selects the entry matching the current global value through
' SetCmbText. The update button calls SetSchema, which copies the combo texts back into the global
' object. KeyDown maps keys onto the buttons and Tab, setting p_iKeyCan so that KeyPress discards
' the character produced by the same key.
Imports proSQLCommander.NET.modSQLCmd

Public Class frmSQLCmdSet
    ' SQL スキーマ設定画面
    Dim p_iKeyCan As Int16 = 0 'キー入力中断フラグ 0=OFF 1=ON

    Private Sub cmdExec_Click(ByVal sender As System.Object _
                            , ByVal e As System.EventArgs) Handles cmdExec.Click

        ' コマンドボタン[更新]押下時の処理
        If SetSchema() Then
            ' スキーマの設定値を更新する

            ' 正常終了した場合はスキーマ設定完了のメッセージを表示し、
            ' コマンドボタン[終了]を押しやすいようにフォーカスを設定する
            lblMess.Text = "スキーマ設定を更新しました。"
            ' Focus moves to the end button only on success, so a following Enter or click closes
            ' the form.
            cmdEnd.Focus()
        Else
            ' スキーマの設定値の更新に失敗した場合はエラーメッセージを表示
            lblMess.Text = "スキーマ設定の更新に失敗しました。"
        End If
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object _
                           , ByVal e As System.EventArgs) Handles cmdEnd.Click

        ' コマンドボタン[終了]押下時の処理
        Me.Close()      ' Formをクローズする
        Me.Dispose()    ' Formが使用しているメモリを解放
    End Sub

    ''' <summary>
    ''' Each combo's displayed Text is stored, not an item value. If one assignment throws, the
    ''' properties already set keep their new values, because nothing is rolled back.
    ''' </summary>
    Private Function SetSchema() As Boolean
        ' スキーマの設定値を更新する

        Try
            ' 各値をグローバルクラスのスキーマ値に設定する
            g_clsCreSche.ptySchHed = cmbHed.Text
            g_clsCreSche.ptySchFmt = cmbFmt.Text
            g_clsCreSche.ptySchFix = cmbFix.Text
            g_clsCreSche.ptySchChr = cmbChr.Text
            g_clsCreSche.ptySchRow = cmbRow.Text

            ' 正常終了(True)を設定する
            SetSchema = True

        Catch objExp As Exception
            ' 異常終了(False)を設定する
            SetSchema = False

        End Try
    End Function
    ''' <summary>
    ''' The empty Catch lets the function fall through with its default value False. The Load
    ''' handler ignores the result either way.
    ''' </summary>
    Private Function GetSchema() As Boolean

        Try
            ' 初期処理
            Call Me.cmbHed.Items.Clear()
            ' Each list is cleared before it is filled, so repeated calls do not duplicate
            ' entries.
            Call Me.cmbHed.Items.Add(New ListItemData("True", 1))
            Call Me.cmbHed.Items.Add(New ListItemData("False", 2))

            Call Me.cmbFmt.Items.Clear()
            Call Me.cmbFmt.Items.Add(New ListItemData("TabDelimited", 1))
            Call Me.cmbFmt.Items.Add(New ListItemData("CSVDelimited", 2))
            Call Me.cmbFmt.Items.Add(New ListItemData("Delimited(""|"")", 3))
            Call Me.cmbFmt.Items.Add(New ListItemData("FixedLength", 4))

            Call Me.cmbFix.Items.Clear()
            Call Me.cmbFix.Items.Add(New ListItemData("RaggedEdge", 1))
            Call Me.cmbFix.Items.Add(New ListItemData("TrueFixedLength", 2))

            Call Me.cmbChr.Items.Clear()
            Call Me.cmbChr.Items.Add(New ListItemData("OEM", 1))
            Call Me.cmbChr.Items.Add(New ListItemData("ANSI", 2))
            Call Me.cmbChr.Items.Add(New ListItemData("UNICODE", 3))

            Call Me.cmbRow.Items.Clear()
            Call Me.cmbRow.Items.Add(New ListItemData("0", 1))
            Call Me.cmbRow.Items.Add(New ListItemData("5", 2))
            Call Me.cmbRow.Items.Add(New ListItemData("10", 3))
            Call Me.cmbRow.Items.Add(New ListItemData("15", 4))
            Call Me.cmbRow.Items.Add(New ListItemData("20", 5))
            Call Me.cmbRow.Items.Add(New ListItemData("25", 6))
            Call Me.cmbRow.Items.Add(New ListItemData("30", 7))

            ' コンボリスト選択処理
            Call Me.SetCmbText(Me.cmbHed, g_clsCreSche.ptySchHed)
            Call Me.SetCmbText(Me.cmbFmt, g_clsCreSche.ptySchFmt)
            Call Me.SetCmbText(Me.cmbFix, g_clsCreSche.ptySchFix)
            Call Me.SetCmbText(Me.cmbChr, g_clsCreSche.ptySchChr)
            Call Me.SetCmbText(Me.cmbRow, g_clsCreSche.ptySchRow)

            ' 正常
            Return True

        Catch objEx As Exception

        End Try
    End Function

    ''' <summary>
    ''' Scans the items in order and shows the first one whose ListItemData Value equals h_sText.
    ''' For example, a text matching the third item of cmbFmt displays that item's ToString. The
    ''' list must hold at least one item, because the fallback reads index 0.
    ''' </summary>
    Public Function SetCmbText(ByRef h_oCmbBox As System.Windows.Forms.ComboBox _
                             , ByVal h_sText As String) As Boolean
        ' 対象コンボボックスのテキストプロパティ値とテキスト格納カラム値を比較し、
        ' 一致する場合、コンボリストとして対象コンボボックスに、当該行を設定する

        ' 処理用変数定義
        Dim iIdx As Integer        ' 一致するテキストプロパティ項目比較用

        ' The counter is 1-based, so each lookup subtracts one to get the zero-based item index.
        For iIdx = 1 To h_oCmbBox.Items.Count
            ' 対象コンボボックスに追加しているアイテム数分ループ

            '一致するテキストプロパティが存在する場合検索を中断する
            If CType(h_oCmbBox.Items.Item(iIdx - 1), ListItemData).Value = h_sText Then
                'ユーザー定義_ListItemData.Value(VALUE)がテキストの場合
                ' コンボボックスのテキストプロパティに該当のユーザー定義_ListItemData.Text(表示値)を設定する
                h_oCmbBox.Text = h_oCmbBox.Items.Item(iIdx - 1).ToString
                Exit For
            End If
        Next

        ' A completed loop leaves iIdx at Count + 1, while Exit For leaves it at Count or below.
        ' With two items and no match, iIdx is 3, which is greater than 2, so the first item is
        ' shown.
        If iIdx > h_oCmbBox.Items.Count Then
            ' ループが最後まで循環した場合、初期値をコンボボックスのテキストプロパティに設定する
            h_oCmbBox.Text = h_oCmbBox.Items.Item(0).ToString
        End If

        Call h_oCmbBox.Refresh()

        Return True
    End Function

    Private Sub frmSQLCmdSet_Load(ByVal sender As System.Object _
                                , ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetSchema()

        p_iKeyCan = 0       ' キー入力中断フラグ[OFF]設定
    End Sub

    Private Sub frmSQLCmdSet_KeyDown(ByVal sender As System.Object _
                                    , ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' キー入力制御
        ' [Ctrl][Enter]   コマンドボタン[更新]を押下
        ' [Esc]           コマンドボタン[終了]を押下
        ' [Enter]         ボタン(コマンド)以外で 次項目へ移動する

        Dim iIdx As Integer

        ' コントロールキー有り
        Select Case True
            ' Select Case True takes the first true branch, so Ctrl wins over Shift or Alt, and
            ' Ctrl+Shift+Enter still updates.
            Case e.Control
                Select Case e.KeyCode

                    Case System.Windows.Forms.Keys.Enter        ' ENTER キー(コマンドボタン更新)
                        ' The flag is set before the click so the Enter character that follows is
                        ' swallowed in KeyPress.
                        p_iKeyCan = 1
                        Call Me.cmdExec_Click(sender, e)

                End Select

                ' シフトキー、オルトキー有りは制御外(自動処理)
            Case e.Shift
            ' Shift or Alt combinations without Ctrl are left to default handling.
            Case e.Alt

            Case Else
                Select Case e.KeyCode

                    Case System.Windows.Forms.Keys.Escape       ' ESC キー(コマンドボタン終了)
                        p_iKeyCan = 1
                        Call Me.cmdEnd_Click(sender, e)


                    Case System.Windows.Forms.Keys.Enter        ' ENTER キー (次項目へ移動)

                        ' Only the form's direct children are checked. ContainsFocus is also true
                        ' for a container whose child has focus.
                        For iIdx = 1 To Me.Controls.Count
                            ' [Enter]押下項目が フォーカスコントロールで ボタン(コマンド)以外の場合 次項目へ
                            If Me.Controls(iIdx - 1).ContainsFocus = True Then
                                ' Controls named with the "cmd" prefix keep Enter's default
                                ' action, so Enter on a button still presses it.
                                If Not Mid$(Me.Controls(iIdx - 1).Name, 1, 3) = "cmd" Then
                                    p_iKeyCan = 1
                                    ' A Tab keystroke moves focus to the next control in tab
                                    ' order.
                                    Call Windows.Forms.SendKeys.Send("{TAB}")
                                End If
                            End If
                        Next
                End Select
        End Select
    End Sub

    Private Sub frmSQLCmdSet_KeyPress(ByVal sender As System.Object _
                                    , ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        ' キーイベント中止処理
        If p_iKeyCan = 1 Then
            ' The flag is cleared here so that only the one character following the handled
            ' KeyDown is suppressed.
            p_iKeyCan = 0
            e.Handled = True
            Exit Sub
        End If

    End Sub
End Class
