' Shows loaded table or file data in the grdData grid and, whenever a cell is entered, writes a
' status line about that cell into txtMess. The status line uses field metadata from
' g_clsConData.g_fldInfo, where entry 0 supplies the record length and grid column i maps to entry
' i+1. Shortcut keys and the grid's context menu open the export, LINQ, filter and sort forms as
' modal dialogs through their shared default instances, so each caption and message label is set
' just before showing. Closing the form resets the shared filter and sort strings, the LINQ flag,
' and the dialogs' query text.
Option Strict Off
Option Explicit On
Public Class frmSQLCmdData
	Inherits System.Windows.Forms.Form
	'/*処理概要/*/////////////////////////////////////////////////////////////////////////////////
	' 機能：テーブル／ファイル／データ、選択データの表示
	' 引数：なし
	' 戻値：なし
	'/*////////////////////////////////////////////////////////////////////////////////////////////
	
	'****************************************************************************
	'* フォームロード
	'****************************************************************************
	Private Sub frmSQLCmdData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		'///////////////////////////////////////////////////////////////////////
		'// 右クリックメニュー表示準備
		'///////////////////////////////////////////////////////////////////////
		grdData.ContextMenuStrip = ContextMenuStrip1
		' The Resize handler is called directly so the grid and message box are sized before the
		' form is first shown, even if no Resize event fires after load.
		frmSQLCmdData_Resize(eventSender, eventArgs)     'Mono: 拡大縮小の後に一度配置する

		
	End Sub
	
	'****************************************************************************
	'* フォームクローズ前処理
	'****************************************************************************
	Private Sub frmSQLCmdData_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'SQL条件クリア
        g_sFilter = ""
        ' Clearing the shared filter and sort conditions and the LINQ flag means the next opened
        ' data view starts with none of this view's conditions.
        g_sSorter = ""
        UseLinqSql = False
		
		frmSQLCmdFilter.txtSQL.Text = ""
		frmSQLCmdSort.txtSQL.Text = ""
		' The LINQ dialog gets back its default query, which selects every row of tblData, while
		' the filter and sort dialogs are emptied.
		frmSQLCmdLinq.txtSQL.Text = "from r in tblData.AsEnumerable() select r"
		
	End Sub
	
	'****************************************************************************
	'* フォームリサイズ
	'****************************************************************************
    Private Sub frmSQLCmdData_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize

        'フォームサイズに合わせてコントロールサイズを変更
        grdData.Height = Me.Height - 55
        ' Fixed margins leave room below the grid for the message box; for example, an 800x600
        ' form gives a grid of 793x545 and a message box 773 wide.
        grdData.Width = (Me.Width - 7)
        txtMess.Width = Me.Width - 27

    End Sub
	
	'****************************************************************************
	'* フォームキーダウン処理
	'****************************************************************************
    Private Sub frmSQLCmdData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'ショートカット
        Select Case e.KeyCode
            '-----------------------------------
            'スペースキー
            '-----------------------------------
        Case Keys.Space

            ' Space toggles the size: only a Normal window is maximized, and any other state,
            ' including minimized, returns to Normal.
            If Me.WindowState = FormWindowState.Normal Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
            End If


            '-----------------------------------
            'Eキー
            '-----------------------------------
        Case Keys.E
            'データエクスポート
            If e.Control = True Then
				' The caption combines the product name and version with the dialog's purpose, and
				' the label is cleared so no earlier message is shown; ShowDialog blocks until the
				' dialog closes.
				frmSQLCmdExp.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString & " /データエクスポート"
				frmSQLCmdExp.lblMess.Text = ""
				frmSQLCmdExp.ShowDialog()
			End If
			
			'-----------------------------------
			'Lキー
			'-----------------------------------
		Case Keys.L
			'ＬＩＮＱコマンド
			If e.Control = True Then
				frmSQLCmdLinq.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /ＬＩＮＱコマンド"
				frmSQLCmdLinq.lblMess.Text = ""
                ' The LINQ dialog is opened through PutLinqForm, the same path the context menu
                ' uses.
                PutLinqForm(g_clsConData.ptyDatSet)
            End If



            '-----------------------------------
            'Fキー
            '-----------------------------------
        Case Keys.F
            'データフィルタ
            If e.Control = True Then
                frmSQLCmdFilter.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データフィルタ"
                frmSQLCmdFilter.lblMess.Text = ""
                ' Plain and additional (Shift) filter differ here only in the caption text passed
                ' to the same dialog.
                frmSQLCmdFilter.ShowDialog()

                '追加フィルタ
            ElseIf e.Shift = True Then
                frmSQLCmdFilter.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データフィルタ(追加モード)"
                frmSQLCmdFilter.lblMess.Text = ""
                frmSQLCmdFilter.ShowDialog()
            End If

            '-----------------------------------
            'Sキー
            '-----------------------------------
        Case Keys.S
            'データソート
            If e.Control = True Then
                frmSQLCmdSort.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データソート"
                frmSQLCmdSort.lblMess.Text = ""
                ' As with the filter, Ctrl and Shift open the same sort dialog with different
                ' captions.
                frmSQLCmdSort.ShowDialog()

                '追加ソート
            ElseIf e.Shift = True Then
                frmSQLCmdSort.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データソート(追加モード)"
                frmSQLCmdSort.lblMess.Text = ""
                frmSQLCmdSort.ShowDialog()
            End If


            '-----------------------------------
            'Pキー
            '-----------------------------------
        Case Keys.P
            'データプリント
            If e.Control = True Then
                frmSQLCmdPrt.lblMess.Text = "評価中のため使用できません。"
            End If


            '-----------------------------------
            'ESCキー
            '-----------------------------------
        Case Keys.Escape
            ' Marking Escape handled stops further key processing, and closing runs FormClosing,
            ' which clears the shared conditions.
            e.Handled = True
            Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Shows the LINQ dialog modally and returns True once it has closed.
    ''' </summary>
    Public Function PutLinqForm(ByVal h_dDatSet As System.Data.DataSet) As Boolean
        'ＬＩＮＱコマンド画面表示
        frmSQLCmdLinq.ShowDialog()
        PutLinqForm = True

    End Function

    Private Sub grdData_CellContentDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdData.CellContentDoubleClick

    End Sub

    Private Sub grdData_CellEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdData.CellEnter

        'セル内容
        Dim r_sCelStr As String = ""
        Dim r_sTypStr As String
        'カーソル位置のフィールド名／型／長さ
        r_sCelStr = r_sCelStr & Space(0) & CStr(eventArgs.RowIndex + 1) & "/" & CStr(grdData.RowCount) & "ﾚｺｰﾄﾞ"
        r_sCelStr = r_sCelStr & Space(5) & "ﾚｺｰﾄﾞ長:" & CStr(g_clsConData.g_fldInfo(0).g_iFldSizN)
        ' Format "##000" pads to at least three digits, so 7 becomes "007" while 1234 stays
        ' "1234"; the bracket shows GetRecSize for the column and the field's size.
        r_sCelStr = r_sCelStr & Space(1) & "[" & Format(GetRecSize(eventArgs.ColumnIndex), "##000") & "：" & Format(g_clsConData.g_fldInfo(eventArgs.ColumnIndex + 1).g_iFldSizN, "##000") & "]"
        r_sCelStr = r_sCelStr & Space(5) & g_clsConData.g_fldInfo(eventArgs.ColumnIndex + 1).g_sFldName

        ' Field name, type and cell text are also kept in CellField, CellType and CellData,
        ' besides appearing in the status line.
        CellField = g_clsConData.g_fldInfo(eventArgs.ColumnIndex + 1).g_sFldName
        r_sTypStr = g_clsConData.g_fldInfo(eventArgs.ColumnIndex + 1).g_sFldTypX
        CellType = r_sTypStr
        ' The type is followed by the field size in parentheses with the same three-digit padding,
        ' e.g. a size of 8 shows as "(008)".
        r_sCelStr = r_sCelStr & Space(1) & r_sTypStr & "(" & Format(g_clsConData.g_fldInfo(eventArgs.ColumnIndex + 1).g_iFldSizN, "##000") & ")"
        r_sCelStr = r_sCelStr & Space(5) & grdData.CurrentCell.Value
        CellData = Convert.ToString(grdData.CurrentCell.Value)
        ' The cell text is also shown as CnvHexData's output with a space separator, inside
        ' brackets.
        r_sCelStr = r_sCelStr & Space(1) & "[" & CnvHexData(Convert.ToString(grdData.CurrentCell.Value), " ") & "]"

        'テキストボックス更新
        txtMess.Text = r_sCelStr

    End Sub
	
	
	''' <summary>
	''' Context-menu handlers repeat the shortcut paths so the same dialogs can be reached with the
	''' mouse; this one matches Ctrl+F.
	''' </summary>
	Private Sub データフィルタToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データフィルタToolStripMenuItem.Click
        'データフィルタ
        frmSQLCmdFilter.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データフィルタ"
        frmSQLCmdFilter.lblMess.Text = ""
        frmSQLCmdFilter.ShowDialog()
    End Sub
	
	''' <summary>
	''' Matches Shift+F: same filter dialog, additional-mode caption.
	''' </summary>
	Private Sub 追加フィルタToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 追加フィルタToolStripMenuItem.Click
        '追加フィルタ
        frmSQLCmdFilter.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データフィルタ(追加モード)"
        frmSQLCmdFilter.lblMess.Text = ""
        frmSQLCmdFilter.ShowDialog()
    End Sub
	
	Private Sub データソートToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データソートToolStripMenuItem.Click
        'データソート
        frmSQLCmdSort.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データソート"
        frmSQLCmdSort.lblMess.Text = ""
        frmSQLCmdSort.ShowDialog()
    End Sub
	
	''' <summary>
	''' Matches Shift+S: same sort dialog, additional-mode caption.
	''' </summary>
	Private Sub 追加ソートToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 追加ソートToolStripMenuItem.Click
        '追加ソート
        frmSQLCmdSort.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データソート(追加モード)"
        frmSQLCmdSort.lblMess.Text = ""
        frmSQLCmdSort.ShowDialog()
    End Sub
	
	Private Sub ＬＩＮＱコマンドToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ＬＩＮＱコマンドToolStripMenuItem.Click
        'LINQコマンド
        frmSQLCmdLinq.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /ＬＩＮＱコマンド"
        frmSQLCmdLinq.lblMess.Text = ""
        ' Goes through PutLinqForm like Ctrl+L, so both entry points behave alike.
        PutLinqForm(g_clsConData.ptyDatSet)

    End Sub

	
	
	Private Sub データエクスポートToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データエクスポートToolStripMenuItem.Click
        'データエクスポート
        frmSQLCmdExp.Text = My.Application.Info.ProductName & " Ver" & My.Application.Info.Version.ToString() & " /データエクスポート"
        frmSQLCmdExp.lblMess.Text = ""
        ' Matches Ctrl+E, opening the export dialog modally with a fresh caption and empty
        ' message.
        frmSQLCmdExp.ShowDialog()
    End Sub
	
End Class
