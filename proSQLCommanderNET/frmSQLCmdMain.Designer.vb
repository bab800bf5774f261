Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdMain))
        Me.lblMess = New System.Windows.Forms.TextBox()
        Me.cmdCon = New System.Windows.Forms.Button()
        Me.cmdExec = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblMess
        '
        Me.lblMess.AcceptsReturn = True
        Me.lblMess.BackColor = System.Drawing.SystemColors.Control
        Me.lblMess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblMess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMess.Location = New System.Drawing.Point(12, 316)
        Me.lblMess.MaxLength = 0
        Me.lblMess.Multiline = True
        Me.lblMess.Name = "lblMess"
        Me.lblMess.ReadOnly = True
        Me.lblMess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMess.Size = New System.Drawing.Size(329, 41)
        Me.lblMess.TabIndex = 9
        Me.lblMess.TabStop = False
        '
        'cmdCon
        '
        Me.cmdCon.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCon.Location = New System.Drawing.Point(348, 324)
        Me.cmdCon.Name = "cmdCon"
        Me.cmdCon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCon.Size = New System.Drawing.Size(81, 25)
        Me.cmdCon.TabIndex = 6
        Me.cmdCon.Text = "接続"
        Me.cmdCon.UseVisualStyleBackColor = False
        '
        'cmdExec
        '
        Me.cmdExec.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExec.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExec.Location = New System.Drawing.Point(436, 324)
        Me.cmdExec.Name = "cmdExec"
        Me.cmdExec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExec.Size = New System.Drawing.Size(81, 25)
        Me.cmdExec.TabIndex = 7
        Me.cmdExec.Text = "実行"
        Me.cmdExec.UseVisualStyleBackColor = False
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(524, 324)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(81, 25)
        Me.cmdEnd.TabIndex = 8
        Me.cmdEnd.Text = "終了"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'txtSQL
        '
        Me.txtSQL.AcceptsReturn = True
        Me.txtSQL.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSQL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSQL.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSQL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSQL.Location = New System.Drawing.Point(12, 12)
        Me.txtSQL.MaxLength = 0
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(593, 297)
        Me.txtSQL.TabIndex = 5
        Me.txtSQL.Text = "select top 10000 * from @FILE"
        Me.txtSQL.SelectionStart = 0
        Me.txtSQL.SelectionLength = 0
        '
        'frmSQLCmdMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 357)
        Me.Controls.Add(Me.lblMess)
        Me.Controls.Add(Me.cmdCon)
        Me.Controls.Add(Me.cmdExec)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.txtSQL)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSQLCmdMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form2"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblMess As System.Windows.Forms.TextBox
    Public WithEvents cmdCon As System.Windows.Forms.Button
    Public WithEvents cmdExec As System.Windows.Forms.Button
    Public WithEvents cmdEnd As System.Windows.Forms.Button
    Public WithEvents txtSQL As System.Windows.Forms.TextBox
End Class
