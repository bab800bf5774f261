' A dialog where the user types or selects a sort expression and applies it to the data shown in
' frmSQLCmdData's grid. Running it converts the text with CnvSQLString and builds a DataView over
' either a copy of LinqRows or the first table of the shared dataset. It applies the sort plus the
' shared g_sFilter and, if any rows remain, saves the sort in g_sSorter, rebinds the grid and
' closes. KeyDown marks consumed shortcuts in p_iKeyCan so the following KeyPress is discarded.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmSQLCmdSort
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 by KeyDown when a shortcut used the key, then cleared by the next KeyPress, which
    ''' marks that key handled.
    ''' </summary>
    Private p_iKeyCan As Short = 0

    Private Sub cmdExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExec.Click
        Dim sExeSQL As String
        Dim iCount As Integer
        Dim oDtaVew As DataView

        Try
            Me.lblMess.Text = "データソート実行中です．．．"

            ' A selection takes priority, so only the highlighted part of a longer text is run.
            If Me.txtSQL.SelectionLength > 0 Then
                sExeSQL = VB.Trim(Me.txtSQL.SelectedText)
            Else
                sExeSQL = VB.Trim(Me.txtSQL.Text)
            End If

            sExeSQL = CnvSQLString(sExeSQL)

            ' An empty LinqRows sequence makes CopyToDataTable throw, and the Catch block reports
            ' that as a failed sort.
            If UseLinqSql Then
                oDtaVew = New DataView(LinqRows.CopyToDataTable())
            Else
                oDtaVew = New DataView(g_clsConData.ptyDatSet.Tables(0))
            End If

            ' An invalid sort or filter expression throws here and its message is shown in
            ' lblMess.
            oDtaVew.Sort = sExeSQL
            oDtaVew.RowFilter = g_sFilter

            iCount = oDtaVew.Count

            ' With zero rows the form stays open and g_sSorter and the grid keep their previous
            ' state.
            If iCount > 0 Then

                g_sSorter = sExeSQL

                frmSQLCmdData.grdData.DataSource = oDtaVew
                frmSQLCmdData.grdData.Refresh()

                Me.lblMess.Text = CStr(iCount) & "件のデータがソートされました。"
                frmSQLCmdData.txtMess.Text = CStr(iCount) & "件のデータがソートされました。"

                Me.Close()

            Else
                Me.lblMess.Text = "データソートされたデータはありませんでした。"
            End If

        Catch ex As Exception
            Me.lblMess.Text = "データソートに失敗しました。 /" & ex.Message
        Finally
            oDtaVew = Nothing
        End Try


    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    Private Sub frmSQLCmdSort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Select Case True takes the first flag that is set, so Ctrl wins when several modifiers
        ' are held, and Shift or Alt alone do nothing.
        Select Case True
            'Controlキーが押されていた場合
            Case e.Control
                Select Case e.KeyCode
                    Case Keys.Enter
                        p_iKeyCan = 1

                        cmdExec_Click(sender, e)

                    Case Keys.F
                        ' Ctrl+F leaves p_iKeyCan at 0, so its KeyPress is not suppressed.
                        p_iKeyCan = 0

                        PutTblFldList(Me.txtSQL, g_clsConData.ptyDatSet, "")

                    Case Keys.A
                        p_iKeyCan = 1

                        Me.txtSQL.SelectionStart = 0
                        Me.txtSQL.SelectionLength = Me.txtSQL.TextLength

                    ' Ctrl+C, X and V match empty cases so the text box keeps its own clipboard
                    ' handling.
                    Case Keys.C
                    Case Keys.X
                    Case Keys.V

                    Case Keys.B
                        p_iKeyCan = 1

                        ' Ctrl+B only rewrites text when something is selected, replacing the
                        ' selection with the CnvSQLComment result.
                        If Me.txtSQL.SelectionLength > 0 Then
                            Me.txtSQL.SelectedText = CnvSQLComment(Me.txtSQL.SelectedText, 0)
                        End If

                End Select

                'SHIFTキーが押されていた場合
            Case e.Shift

                'ALTキーが押されていた場合
            Case e.Alt

                'どのキーも押されていない場合
            Case Else
                Select Case e.KeyCode
                    Case Keys.Escape
                        p_iKeyCan = 1

                        cmdEnd_Click(sender, e)
                End Select

        End Select

    End Sub

    Private Sub frmSQLCmdSort_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If p_iKeyCan = 1 Then
            p_iKeyCan = 0
            e.Handled = True
        End If

    End Sub

    Private Sub frmSQLCmdSort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sSortTxt As String

        ' Existing non-blank text gets a new line and comma first, so "colA asc" plus CellField
        ' colB becomes "colA asc", new line, ", colB asc".
        If Me.Text Like "*(追加モード)*" Then

            sSortTxt = ""

            If VB.Trim(Me.txtSQL.Text) <> "" Then
                sSortTxt = sSortTxt & ControlChars.NewLine & ", "
            End If

            sSortTxt = sSortTxt & CellField & " asc"

            Me.txtSQL.Text = Me.txtSQL.Text & sSortTxt

            '文字列の最後までカーソルを移動する
            Me.txtSQL.SelectionStart = Me.txtSQL.Text.Length
            Me.txtSQL.SelectionLength = 0

        End If

        p_iKeyCan = 0
        frmSQLCmdSort_Resize(sender, e)     'Mono: 拡大縮小の後に一度配置する

    End Sub

    Private Sub frmSQLCmdSort_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Sizes follow the form's bottom and right edges, e.g. a height of 300 gives a text box
        ' 218 high and buttons at top 241.
        Me.txtSQL.Height = Me.Height - 82
        Me.lblMess.Top = Me.Height - 67
        Me.cmdExec.Top = Me.Height - 59
        Me.cmdEnd.Top = Me.Height - 59

        Me.txtSQL.Width = Me.Width - 25
        Me.lblMess.Width = Me.Width - 289
        Me.cmdExec.Left = Me.Width - 186
        Me.cmdEnd.Left = Me.Width - 98

    End Sub
End Class
