''' <summary>
''' Dialog that shows a report view and routes keyboard shortcuts to its buttons: Ctrl+Enter runs
''' the execute handler, Escape closes the form, and Space toggles maximized size. KeyDown flags
''' each handled shortcut so the KeyPress that follows is swallowed. Resize pins the controls to the
''' bottom and right edges with fixed offsets.
''' </summary>
Public Class frmSQLCmdPrt
    ''' <summary>
    ''' Set to 1 when KeyDown acts on Ctrl+Enter or Escape, then reset by the next KeyPress, which
    ''' marks that key handled.
    ''' </summary>
    Private p_iKeyCan As Short = 0

    Private Sub cmdExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExec.Click
        Me.lblMess.Text = "評価中のため使用できません。"
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        Me.Close()
    End Sub

    Private Sub frmSQLCmdPrt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control = True Then
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Enter
                    p_iKeyCan = 1
                    Me.cmdExec_Click(sender, e)
            End Select
        Else
            ' Shift or Alt combinations are ignored, so Shift+Escape and Alt+Space do nothing
            ' here.
            If e.Shift = True Then Exit Sub
            If e.Alt = True Then Exit Sub
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Escape
                    p_iKeyCan = 1
                    Me.cmdEnd_Click(sender, e)
                Case Windows.Forms.Keys.Space
                    ' From a minimized state this branch restores the form to Normal. Space does
                    ' not set the flag, so the space character still reaches KeyPress.
                    If Me.WindowState = FormWindowState.Normal Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                Case Else
            End Select
        End If
    End Sub

    Private Sub frmSQLCmdPrt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If p_iKeyCan = 1 Then
            p_iKeyCan = 0
            e.Handled = True
        End If
    End Sub

    Private Sub frmSQLCmdPrt_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Offsets use the outer form height, so a height of 400 gives a report height of 315 and
        ' button tops of 341.
        Me.repView.Height = Me.Height - 85
        Me.lblMess.Top = Me.Height - 67
        Me.cmdExec.Top = Me.Height - 59
        Me.cmdEnd.Top = Me.Height - 59
        Me.repView.Width = Me.Width - 32
        Me.lblMess.Width = Me.Width - 289
        Me.cmdExec.Left = Me.Width - 186
        Me.cmdEnd.Left = Me.Width - 98
    End Sub
End Class
