' Filters the grid's current rows with an expression the user types, then shows the matches on the
' data form. Run (the button, or Ctrl+Enter) builds a DataView over the source rows, keeping the
' current sort order, and applies the text as its row filter. Only a non-empty result replaces the
' grid source, records the filter and closes the form. When the title marks add mode, the load
' step appends a condition for the chosen cell. The KeyDown handler sets a flag so that KeyPress
' discards the character its shortcut keys would otherwise type.
Option Strict Off
Option Explicit On
Friend Class frmSQLCmdFilter
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Set to 1 by a handled shortcut in KeyDown, and cleared by the next KeyPress, which also
    ''' swallows that key's character.
    ''' </summary>
    Private p_iKeyCan As Short = 0

	Private Sub cmdExec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExec.Click
		Dim dvData As System.Data.DataView
		Dim sFil As String
		Dim iRwC As Integer

		Try
			lblMess.Text = "データフィルタ実行中です．．．"

			' A selection lets the user run one part of the text and ignore the rest.
			If txtSQL.SelectionLength > 0 Then
				sFil = Trim(txtSQL.SelectedText)
			Else
				sFil = Trim(txtSQL.Text)
			End If
			sFil = CnvSQLString(sFil)

			' The view is built over either the LINQ result copied into a table or the first table
			' of the loaded data set.
			If UseLinqSql Then
                dvData = New DataView(LinqRows.CopyToDataTable)
            Else
                dvData = New DataView(g_clsConData.ptyDatSet.Tables(0))
            End If

            dvData.RowFilter = sFil
            ' Reuses the grid's stored sort so that filtering keeps the current order.
            dvData.Sort = g_sSorter
			iRwC = dvData.Count

			' With no matching rows, the grid and the stored filter stay as they were and the form
			' stays open for another try.
			If iRwC > 0 Then
				g_sFilter = sFil
				frmSQLCmdData.grdData.DataSource = dvData
				frmSQLCmdData.grdData.Refresh()
				lblMess.Text = CStr(iRwC) & "件のデータがフィルタ選択されました。"
				frmSQLCmdData.txtMess.Text = CStr(iRwC) & "件のデータがフィルタ選択されました。"
				Me.Close()
			Else
				lblMess.Text = "データフィルタされたデータはありませんでした。"
			End If

		Catch ex As Exception
			' An expression that the row filter cannot parse or evaluate raises an error, which
			' ends up here as a message.
			lblMess.Text = "データフィルタに失敗しました。 " & "/" & ex.Message
		Finally
			dvData = Nothing
		End Try

	End Sub
	Private Sub cmdEnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnd.Click
		Me.Close()
	End Sub
    Private Sub frmSQLCmdFilter_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Select Case True takes the first true case, so Control wins over Shift and Alt. Escape
        ' acts only when none of the three modifiers is held.
        Select Case True
            Case eventArgs.Control
                Select Case eventArgs.KeyCode
                    Case System.Windows.Forms.Keys.Return
                        p_iKeyCan = 1
                        Call cmdExec_Click(eventSender, eventArgs)

                    Case System.Windows.Forms.Keys.F 'ctrl + "F"
                        p_iKeyCan = 0
                        ' The flag is cleared here, so the character typed by this key is not
                        ' suppressed.
                        Call PutTblFldList(txtSQL, g_clsConData.ptyDatSet, "")

                    Case System.Windows.Forms.Keys.A 'ctrl + "A"
                        p_iKeyCan = 1
                        txtSQL.SelectionStart = 0
                        txtSQL.SelectionLength = txtSQL.TextLength

                    Case System.Windows.Forms.Keys.C 'ctrl + "C"
                        'システムコピー

                    Case System.Windows.Forms.Keys.X 'ctrl + "X"
                        'システムカット

                    Case System.Windows.Forms.Keys.V 'ctrl + "V"
                        'システムペースト

                    Case System.Windows.Forms.Keys.B 'ctrl + "B"
                        p_iKeyCan = 1
                        If txtSQL.SelectionLength > 0 Then
                            ' Replaces only the selection with the result of CnvSQLComment;
                            ' nothing happens without a selection.
                            txtSQL.SelectedText = CnvSQLComment(txtSQL.SelectedText, 0) 'コメントされている場合は戻す。
                        End If

                End Select
            Case eventArgs.Shift
                'なし
            Case eventArgs.Alt
                'なし
            Case Else
                Select Case eventArgs.KeyCode
                    Case System.Windows.Forms.Keys.Escape 'ESC
                        p_iKeyCan = 1
                        Call cmdEnd_Click(eventSender, eventArgs)
                End Select
        End Select

    End Sub
    Private Sub frmSQLCmdFilter_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If p_iKeyCan = 1 Then
            p_iKeyCan = 0
            e.Handled = True
        End If
    End Sub

	Private Sub frmSQLCmdFilter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim sSce As String

		If Me.Text Like "*(追加モード)*" Then
			sSce = ""
            ' Joins with And only when there is existing text, so an empty box gets a bare
            ' condition.
            If Trim(txtSQL.Text) <> "" Then
                sSce &= vbCrLf & " And "
            End If
            ' Quotes the value only for cell type "X", with its quotes doubled. For example, NAME,
            ' X, O'K gives NAME = 'O''K', and another type gives NAME = 12.
            sSce &= CellField & " = " & IIf(CellType = "X", "'", "") & Replace(CellData, "'", "''") & IIf(CellType = "X", "'", "")

			txtSQL.Text = txtSQL.Text & sSce
			' Puts the caret after the appended condition, with nothing selected.
			txtSQL.SelectionStart = txtSQL.Text.Length
			txtSQL.SelectionLength = 0

		End If

		p_iKeyCan = 0
		frmSQLCmdFilter_Resize(eventSender, eventArgs)     'Mono: 拡大縮小の後に一度配置する

	End Sub


	Private Sub frmSQLCmdFilter_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		' Division binds first, so each line subtracts a fixed offset from the form size: 1230/15
		' is 82, so a form 400 high gives a text box 318 high.
		txtSQL.Height = CInt(Me.Height - 1230 / 15)
		lblMess.Top = CInt(Me.Height - 1005 / 15)
		cmdExec.Top = CInt(Me.Height - 885 / 15)
		cmdEnd.Top = CInt(Me.Height - 885 / 15)
		txtSQL.Width = CInt(Me.Width - 375 / 15)
		lblMess.Width = CInt(Me.Width - 4335 / 15)
		cmdExec.Left = CInt(Me.Width - 2790 / 15)
		cmdEnd.Left = CInt(Me.Width - 1470 / 15)
	End Sub
End Class
