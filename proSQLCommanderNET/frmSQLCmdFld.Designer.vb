<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdFld
#Region "Windows フォーム デザイナで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Friend WithEvents cmbTbl As System.Windows.Forms.ComboBox
	Friend WithEvents lstFld As System.Windows.Forms.ListBox
	Public WithEvents cmdEnd As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。 
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdFld))
        Me.cmbTbl = New System.Windows.Forms.ComboBox()
        Me.lstFld = New System.Windows.Forms.ListBox()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmbTbl
        '
        Me.cmbTbl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTbl.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.cmbTbl.FormattingEnabled = True
        Me.cmbTbl.Location = New System.Drawing.Point(1, 2)
        Me.cmbTbl.Name = "cmbTbl"
        Me.cmbTbl.Size = New System.Drawing.Size(273, 24)
        Me.cmbTbl.TabIndex = 2
        '
        'lstFld
        '
        Me.lstFld.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.lstFld.FormattingEnabled = True
        Me.lstFld.ItemHeight = 16
        Me.lstFld.Location = New System.Drawing.Point(1, 28)
        Me.lstFld.Name = "lstFld"
        Me.lstFld.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstFld.Size = New System.Drawing.Size(273, 580)
        Me.lstFld.TabIndex = 0
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(182, 614)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(81, 25)
        Me.cmdEnd.TabIndex = 1
        Me.cmdEnd.Text = "終了"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'frmSQLCmdFld
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 649)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.lstFld)
        Me.Controls.Add(Me.cmbTbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLCmdFld"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSQLCmdFld"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
