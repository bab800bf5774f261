' A table list dialog that Enter or Escape closes. However it closes, FormClosing joins the
' selected list entries with commas and passes the string to SetInsTextBox along with the shared
' g_oTxtBox.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Reflection.Assembly

Public Class frmSQLCmdTbl
    Inherits System.Windows.Forms.Form

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    ''-------------------------------------------------------------------------------
    'テーブル一覧画面のキー制限
    Private Sub frmSQLCmdTbl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Both keys only close the form, so either route ends in FormClosing, which inserts the
        ' selection.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Enter
                e.Handled = True
                cmdEnd_Click(sender, e)

            Case Windows.Forms.Keys.Escape
                e.Handled = True
                cmdEnd_Click(sender, e)

        End Select

    End Sub

    '-------------------------------------------------------------------------------
    'フォーム終了時、選択テーブル名をテキストボックスに設定する
    Private Sub frmSQLCmdTbl_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SetTblStr()
    End Sub

    Private Function SetTblStr() As Boolean

        Dim iLpc As Integer
        Dim sTblStr As String

        sTblStr = ""
        ' The 1-based counter indexes the 0-based SelectedItems, adding a comma before every item
        ' but the first: A and B give "A,B", and no selection gives an empty string.
        For iLpc = 1 To Me.lstTbl.SelectedItems.Count
            sTblStr = sTblStr + (IIf(iLpc = 1, "", ",") & Me.lstTbl.SelectedItems.Item(iLpc - 1).ToString)
        Next

        Call SetInsTextBox(g_oTxtBox, sTblStr)

        ' The result is always True.
        Return True

    End Function

End Class
