<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdCon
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
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdCon))
        Me.cmdODBC = New System.Windows.Forms.Button
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdCpyFile = New System.Windows.Forms.Button
        Me.cmdInpFile = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.txtCopy = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TabFile = New System.Windows.Forms.TabPage
        Me.cmbFle = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbDb = New System.Windows.Forms.ComboBox
        Me.TabCtrl = New System.Windows.Forms.TabControl
        Me.TabDb = New System.Windows.Forms.TabPage
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.cmdCon = New System.Windows.Forms.Button
        Me.cmdEnd = New System.Windows.Forms.Button
        Me.CDlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.lblMess = New System.Windows.Forms.TextBox
        Me.TabFile.SuspendLayout()
        Me.TabCtrl.SuspendLayout()
        Me.TabDb.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdODBC
        '
        Me.cmdODBC.BackColor = System.Drawing.SystemColors.Control
        Me.cmdODBC.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdODBC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdODBC.Location = New System.Drawing.Point(380, 119)
        Me.cmdODBC.Name = "cmdODBC"
        Me.cmdODBC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdODBC.Size = New System.Drawing.Size(46, 22)
        Me.cmdODBC.TabIndex = 4
        Me.cmdODBC.TabStop = False
        Me.cmdODBC.Text = "ODBC"
        Me.cmdODBC.UseVisualStyleBackColor = False
        '
        'txtUser
        '
        Me.txtUser.AcceptsReturn = True
        Me.txtUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUser.Location = New System.Drawing.Point(106, 62)
        Me.txtUser.MaxLength = 0
        Me.txtUser.Name = "txtUser"
        Me.txtUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUser.Size = New System.Drawing.Size(321, 19)
        Me.txtUser.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(17, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(73, 17)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "パスワード"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(17, 65)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(73, 17)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "ユーザ名"
        '
        'cmdCpyFile
        '
        Me.cmdCpyFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCpyFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCpyFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCpyFile.Location = New System.Drawing.Point(408, 94)
        Me.cmdCpyFile.Name = "cmdCpyFile"
        Me.cmdCpyFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCpyFile.Size = New System.Drawing.Size(19, 19)
        Me.cmdCpyFile.TabIndex = 9
        Me.cmdCpyFile.TabStop = False
        Me.cmdCpyFile.Text = "…"
        Me.cmdCpyFile.UseVisualStyleBackColor = False
        '
        'cmdInpFile
        '
        Me.cmdInpFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInpFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInpFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInpFile.Location = New System.Drawing.Point(408, 62)
        Me.cmdInpFile.Name = "cmdInpFile"
        Me.cmdInpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInpFile.Size = New System.Drawing.Size(19, 19)
        Me.cmdInpFile.TabIndex = 7
        Me.cmdInpFile.TabStop = False
        Me.cmdInpFile.Text = "…"
        Me.cmdInpFile.UseVisualStyleBackColor = False
        '
        'txtFile
        '
        Me.txtFile.AcceptsReturn = True
        Me.txtFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFile.Location = New System.Drawing.Point(106, 62)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Name = "txtFile"
        Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFile.Size = New System.Drawing.Size(305, 19)
        Me.txtFile.TabIndex = 6
        '
        'txtCopy
        '
        Me.txtCopy.AcceptsReturn = True
        Me.txtCopy.BackColor = System.Drawing.SystemColors.Window
        Me.txtCopy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCopy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCopy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCopy.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCopy.Location = New System.Drawing.Point(106, 94)
        Me.txtCopy.MaxLength = 0
        Me.txtCopy.Name = "txtCopy"
        Me.txtCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCopy.Size = New System.Drawing.Size(305, 19)
        Me.txtCopy.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(17, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(73, 17)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "ファイル名"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(17, 33)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(91, 17)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "種類選択/自動"
        '
        'TabFile
        '
        Me.TabFile.Controls.Add(Me.cmdCpyFile)
        Me.TabFile.Controls.Add(Me.cmdInpFile)
        Me.TabFile.Controls.Add(Me.txtFile)
        Me.TabFile.Controls.Add(Me.txtCopy)
        Me.TabFile.Controls.Add(Me.cmbFle)
        Me.TabFile.Controls.Add(Me.Label8)
        Me.TabFile.Controls.Add(Me.Label9)
        Me.TabFile.Controls.Add(Me.Label10)
        Me.TabFile.Location = New System.Drawing.Point(4, 21)
        Me.TabFile.Name = "TabFile"
        Me.TabFile.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFile.Size = New System.Drawing.Size(461, 155)
        Me.TabFile.TabIndex = 1
        Me.TabFile.Text = "ファイルデータ"
        Me.TabFile.UseVisualStyleBackColor = True
        '
        'cmbFle
        '
        Me.cmbFle.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFle.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFle.Items.AddRange(New Object() {"TSV", "TSV (改行あり)", "CSV", "CSV (ﾍｯﾀﾞあり)", "XLS", "XLS (ﾍｯﾀﾞあり)", "XML", "XML (ｴﾝｺｰﾄﾞ)", "HTM"})
        Me.cmbFle.Location = New System.Drawing.Point(106, 30)
        Me.cmbFle.Name = "cmbFle"
        Me.cmbFle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFle.Size = New System.Drawing.Size(321, 20)
        Me.cmbFle.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(17, 97)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(73, 17)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "コピー句"
        '
        'cmbDb
        '
        Me.cmbDb.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDb.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDb.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDb.Location = New System.Drawing.Point(106, 30)
        Me.cmbDb.Name = "cmbDb"
        Me.cmbDb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDb.Size = New System.Drawing.Size(321, 20)
        Me.cmbDb.TabIndex = 1
        '
        'TabCtrl
        '
        Me.TabCtrl.Controls.Add(Me.TabDb)
        Me.TabCtrl.Controls.Add(Me.TabFile)
        Me.TabCtrl.Location = New System.Drawing.Point(11, 12)
        Me.TabCtrl.Name = "TabCtrl"
        Me.TabCtrl.SelectedIndex = 0
        Me.TabCtrl.Size = New System.Drawing.Size(469, 180)
        Me.TabCtrl.TabIndex = 0
        '
        'TabDb
        '
        Me.TabDb.Controls.Add(Me.cmdODBC)
        Me.TabDb.Controls.Add(Me.txtUser)
        Me.TabDb.Controls.Add(Me.Label5)
        Me.TabDb.Controls.Add(Me.Label6)
        Me.TabDb.Controls.Add(Me.Label7)
        Me.TabDb.Controls.Add(Me.txtPass)
        Me.TabDb.Controls.Add(Me.cmbDb)
        Me.TabDb.Location = New System.Drawing.Point(4, 21)
        Me.TabDb.Name = "TabDb"
        Me.TabDb.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDb.Size = New System.Drawing.Size(461, 155)
        Me.TabDb.TabIndex = 0
        Me.TabDb.Text = "データベース"
        Me.TabDb.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(17, 33)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(73, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "ＤＢ選択"
        '
        'txtPass
        '
        Me.txtPass.AcceptsReturn = True
        Me.txtPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtPass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPass.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPass.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPass.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPass.Location = New System.Drawing.Point(106, 94)
        Me.txtPass.MaxLength = 0
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPass.Size = New System.Drawing.Size(321, 19)
        Me.txtPass.TabIndex = 3
        '
        'cmdCon
        '
        Me.cmdCon.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCon.Location = New System.Drawing.Point(309, 198)
        Me.cmdCon.Name = "cmdCon"
        Me.cmdCon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCon.Size = New System.Drawing.Size(81, 25)
        Me.cmdCon.TabIndex = 10
        Me.cmdCon.Text = "接続"
        Me.cmdCon.UseVisualStyleBackColor = False
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(396, 198)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(81, 25)
        Me.cmdEnd.TabIndex = 11
        Me.cmdEnd.Text = "終了"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'lblMess
        '
        Me.lblMess.AcceptsReturn = True
        Me.lblMess.BackColor = System.Drawing.SystemColors.Menu
        Me.lblMess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblMess.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.lblMess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMess.Location = New System.Drawing.Point(12, 194)
        Me.lblMess.MaxLength = 0
        Me.lblMess.Multiline = True
        Me.lblMess.Name = "lblMess"
        Me.lblMess.ReadOnly = True
        Me.lblMess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMess.Size = New System.Drawing.Size(294, 37)
        Me.lblMess.TabIndex = 22
        Me.lblMess.TabStop = False
        '
        'frmSQLCmdCon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 232)
        Me.Controls.Add(Me.lblMess)
        Me.Controls.Add(Me.TabCtrl)
        Me.Controls.Add(Me.cmdCon)
        Me.Controls.Add(Me.cmdEnd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLCmdCon"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSQLCmdCon"
        Me.TabFile.ResumeLayout(False)
        Me.TabFile.PerformLayout()
        Me.TabCtrl.ResumeLayout(False)
        Me.TabDb.ResumeLayout(False)
        Me.TabDb.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdODBC As System.Windows.Forms.Button
    Public WithEvents txtUser As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents cmdCpyFile As System.Windows.Forms.Button
    Public WithEvents cmdInpFile As System.Windows.Forms.Button
    Public WithEvents txtFile As System.Windows.Forms.TextBox
    Public WithEvents txtCopy As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabFile As System.Windows.Forms.TabPage
    Public WithEvents cmbFle As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents cmbDb As System.Windows.Forms.ComboBox
    Friend WithEvents TabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents TabDb As System.Windows.Forms.TabPage
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtPass As System.Windows.Forms.TextBox
    Public WithEvents cmdCon As System.Windows.Forms.Button
    Public WithEvents cmdEnd As System.Windows.Forms.Button
    Public WithEvents CDlgOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents lblMess As System.Windows.Forms.TextBox
End Class
