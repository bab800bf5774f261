<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdExp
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdExp))
        Me.cmdExp = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.proBar = New System.Windows.Forms.ProgressBar()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdExpFile = New System.Windows.Forms.Button()
        Me.txtExpFile = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoExpCob = New System.Windows.Forms.RadioButton()
        Me.rdoExpSch = New System.Windows.Forms.RadioButton()
        Me.rdoExpIns = New System.Windows.Forms.RadioButton()
        Me.rdoExpXls = New System.Windows.Forms.RadioButton()
        Me.rdoExpDat = New System.Windows.Forms.RadioButton()
        Me.rdoExpCsv = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkOptZerCut = New System.Windows.Forms.CheckBox()
        Me.chkOptQuoNum = New System.Windows.Forms.CheckBox()
        Me.chkOptSemi = New System.Windows.Forms.CheckBox()
        Me.chkOptCrlf = New System.Windows.Forms.CheckBox()
        Me.chkOptZerSet = New System.Windows.Forms.CheckBox()
        Me.chkOptRtrim = New System.Windows.Forms.CheckBox()
        Me.chkOptLtrim = New System.Windows.Forms.CheckBox()
        Me.chkOptQuoChr = New System.Windows.Forms.CheckBox()
        Me.chkOptTitle = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblMess = New System.Windows.Forms.TextBox()
        Me.CDlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdExp
        '
        Me.cmdExp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExp.Location = New System.Drawing.Point(426, 189)
        Me.cmdExp.Name = "cmdExp"
        Me.cmdExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExp.Size = New System.Drawing.Size(81, 25)
        Me.cmdExp.TabIndex = 4
        Me.cmdExp.Text = "出力"
        Me.cmdExp.UseVisualStyleBackColor = False
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(513, 189)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(81, 25)
        Me.cmdEnd.TabIndex = 5
        Me.cmdEnd.Text = "終了"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'proBar
        '
        Me.proBar.Location = New System.Drawing.Point(12, 189)
        Me.proBar.Name = "proBar"
        Me.proBar.Size = New System.Drawing.Size(408, 19)
        Me.proBar.TabIndex = 3
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Location = New System.Drawing.Point(408, 94)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(19, 19)
        Me.Button3.TabIndex = 8
        Me.Button3.TabStop = False
        Me.Button3.Text = "…"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBox2.Location = New System.Drawing.Point(106, 94)
        Me.TextBox2.MaxLength = 0
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2.Size = New System.Drawing.Size(305, 19)
        Me.TextBox2.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(17, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(73, 17)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "出力ファイル"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(17, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(73, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "ファイル名"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(17, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(73, 17)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "種類選択"
        '
        'cmdExpFile
        '
        Me.cmdExpFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExpFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExpFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExpFile.Location = New System.Drawing.Point(561, 13)
        Me.cmdExpFile.Name = "cmdExpFile"
        Me.cmdExpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExpFile.Size = New System.Drawing.Size(19, 19)
        Me.cmdExpFile.TabIndex = 2
        Me.cmdExpFile.TabStop = False
        Me.cmdExpFile.Text = "…"
        Me.cmdExpFile.UseVisualStyleBackColor = False
        '
        'txtExpFile
        '
        Me.txtExpFile.AcceptsReturn = True
        Me.txtExpFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtExpFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtExpFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtExpFile.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtExpFile.Location = New System.Drawing.Point(66, 13)
        Me.txtExpFile.MaxLength = 0
        Me.txtExpFile.Name = "txtExpFile"
        Me.txtExpFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtExpFile.Size = New System.Drawing.Size(495, 19)
        Me.txtExpFile.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(73, 17)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "ファイル名"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoExpCob)
        Me.GroupBox1.Controls.Add(Me.rdoExpSch)
        Me.GroupBox1.Controls.Add(Me.rdoExpIns)
        Me.GroupBox1.Controls.Add(Me.rdoExpXls)
        Me.GroupBox1.Controls.Add(Me.rdoExpDat)
        Me.GroupBox1.Controls.Add(Me.rdoExpCsv)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 37)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "出力形式"
        '
        'rdoExpCob
        '
        Me.rdoExpCob.AutoSize = True
        Me.rdoExpCob.Location = New System.Drawing.Point(484, 14)
        Me.rdoExpCob.Name = "rdoExpCob"
        Me.rdoExpCob.Size = New System.Drawing.Size(96, 16)
        Me.rdoExpCob.TabIndex = 5
        Me.rdoExpCob.Text = "コピー句ファイル"
        Me.rdoExpCob.UseVisualStyleBackColor = True
        '
        'rdoExpSch
        '
        Me.rdoExpSch.AutoSize = True
        Me.rdoExpSch.Location = New System.Drawing.Point(383, 14)
        Me.rdoExpSch.Name = "rdoExpSch"
        Me.rdoExpSch.Size = New System.Drawing.Size(95, 16)
        Me.rdoExpSch.TabIndex = 4
        Me.rdoExpSch.Text = "スキーマファイル"
        Me.rdoExpSch.UseVisualStyleBackColor = True
        '
        'rdoExpIns
        '
        Me.rdoExpIns.AutoSize = True
        Me.rdoExpIns.Location = New System.Drawing.Point(280, 14)
        Me.rdoExpIns.Name = "rdoExpIns"
        Me.rdoExpIns.Size = New System.Drawing.Size(97, 16)
        Me.rdoExpIns.TabIndex = 3
        Me.rdoExpIns.Text = "INSERTファイル"
        Me.rdoExpIns.UseVisualStyleBackColor = True
        '
        'rdoExpXls
        '
        Me.rdoExpXls.AutoSize = True
        Me.rdoExpXls.Location = New System.Drawing.Point(186, 14)
        Me.rdoExpXls.Name = "rdoExpXls"
        Me.rdoExpXls.Size = New System.Drawing.Size(88, 16)
        Me.rdoExpXls.TabIndex = 2
        Me.rdoExpXls.Text = "エクセルデータ"
        Me.rdoExpXls.UseVisualStyleBackColor = True
        '
        'rdoExpDat
        '
        Me.rdoExpDat.AutoSize = True
        Me.rdoExpDat.Location = New System.Drawing.Point(93, 14)
        Me.rdoExpDat.Name = "rdoExpDat"
        Me.rdoExpDat.Size = New System.Drawing.Size(87, 16)
        Me.rdoExpDat.TabIndex = 1
        Me.rdoExpDat.Text = "固定長データ"
        Me.rdoExpDat.UseVisualStyleBackColor = True
        '
        'rdoExpCsv
        '
        Me.rdoExpCsv.AutoSize = True
        Me.rdoExpCsv.Checked = True
        Me.rdoExpCsv.Location = New System.Drawing.Point(13, 14)
        Me.rdoExpCsv.Name = "rdoExpCsv"
        Me.rdoExpCsv.Size = New System.Drawing.Size(74, 16)
        Me.rdoExpCsv.TabIndex = 0
        Me.rdoExpCsv.TabStop = True
        Me.rdoExpCsv.Text = "CSVデータ"
        Me.rdoExpCsv.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkOptZerCut)
        Me.GroupBox2.Controls.Add(Me.chkOptQuoNum)
        Me.GroupBox2.Controls.Add(Me.chkOptSemi)
        Me.GroupBox2.Controls.Add(Me.chkOptCrlf)
        Me.GroupBox2.Controls.Add(Me.chkOptZerSet)
        Me.GroupBox2.Controls.Add(Me.chkOptRtrim)
        Me.GroupBox2.Controls.Add(Me.chkOptLtrim)
        Me.GroupBox2.Controls.Add(Me.chkOptQuoChr)
        Me.GroupBox2.Controls.Add(Me.chkOptTitle)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 46)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(592, 89)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "出力オプション"
        '
        'chkOptZerCut
        '
        Me.chkOptZerCut.AutoSize = True
        Me.chkOptZerCut.Location = New System.Drawing.Point(383, 62)
        Me.chkOptZerCut.Name = "chkOptZerCut"
        Me.chkOptZerCut.Size = New System.Drawing.Size(138, 16)
        Me.chkOptZerCut.TabIndex = 8
        Me.chkOptZerCut.Text = "数値項目はゼロサプレス"
        Me.chkOptZerCut.UseVisualStyleBackColor = True
        '
        'chkOptQuoNum
        '
        Me.chkOptQuoNum.AutoSize = True
        Me.chkOptQuoNum.Location = New System.Drawing.Point(383, 18)
        Me.chkOptQuoNum.Name = "chkOptQuoNum"
        Me.chkOptQuoNum.Size = New System.Drawing.Size(132, 16)
        Me.chkOptQuoNum.TabIndex = 6
        Me.chkOptQuoNum.Text = "数値項目は「""」で囲む"
        Me.chkOptQuoNum.UseVisualStyleBackColor = True
        '
        'chkOptSemi
        '
        Me.chkOptSemi.AutoSize = True
        Me.chkOptSemi.Location = New System.Drawing.Point(13, 62)
        Me.chkOptSemi.Name = "chkOptSemi"
        Me.chkOptSemi.Size = New System.Drawing.Size(76, 16)
        Me.chkOptSemi.TabIndex = 2
        Me.chkOptSemi.Text = "「；」の挿入"
        Me.chkOptSemi.UseVisualStyleBackColor = True
        '
        'chkOptCrlf
        '
        Me.chkOptCrlf.AutoSize = True
        Me.chkOptCrlf.Location = New System.Drawing.Point(13, 40)
        Me.chkOptCrlf.Name = "chkOptCrlf"
        Me.chkOptCrlf.Size = New System.Drawing.Size(109, 16)
        Me.chkOptCrlf.TabIndex = 1
        Me.chkOptCrlf.Text = "改行コードの挿入"
        Me.chkOptCrlf.UseVisualStyleBackColor = True
        '
        'chkOptZerSet
        '
        Me.chkOptZerSet.AutoSize = True
        Me.chkOptZerSet.Location = New System.Drawing.Point(383, 40)
        Me.chkOptZerSet.Name = "chkOptZerSet"
        Me.chkOptZerSet.Size = New System.Drawing.Size(138, 16)
        Me.chkOptZerSet.TabIndex = 7
        Me.chkOptZerSet.Text = "数値項目は前ゼロセット"
        Me.chkOptZerSet.UseVisualStyleBackColor = True
        '
        'chkOptRtrim
        '
        Me.chkOptRtrim.AutoSize = True
        Me.chkOptRtrim.Location = New System.Drawing.Point(186, 62)
        Me.chkOptRtrim.Name = "chkOptRtrim"
        Me.chkOptRtrim.Size = New System.Drawing.Size(142, 16)
        Me.chkOptRtrim.TabIndex = 5
        Me.chkOptRtrim.Text = "文字項目は右余白カット"
        Me.chkOptRtrim.UseVisualStyleBackColor = True
        '
        'chkOptLtrim
        '
        Me.chkOptLtrim.AutoSize = True
        Me.chkOptLtrim.Location = New System.Drawing.Point(186, 40)
        Me.chkOptLtrim.Name = "chkOptLtrim"
        Me.chkOptLtrim.Size = New System.Drawing.Size(142, 16)
        Me.chkOptLtrim.TabIndex = 4
        Me.chkOptLtrim.Text = "文字項目は左余白カット"
        Me.chkOptLtrim.UseVisualStyleBackColor = True
        '
        'chkOptQuoChr
        '
        Me.chkOptQuoChr.AutoSize = True
        Me.chkOptQuoChr.Location = New System.Drawing.Point(186, 18)
        Me.chkOptQuoChr.Name = "chkOptQuoChr"
        Me.chkOptQuoChr.Size = New System.Drawing.Size(132, 16)
        Me.chkOptQuoChr.TabIndex = 3
        Me.chkOptQuoChr.Text = "文字項目は「""」で囲む"
        Me.chkOptQuoChr.UseVisualStyleBackColor = True
        '
        'chkOptTitle
        '
        Me.chkOptTitle.AutoSize = True
        Me.chkOptTitle.Location = New System.Drawing.Point(13, 18)
        Me.chkOptTitle.Name = "chkOptTitle"
        Me.chkOptTitle.Size = New System.Drawing.Size(105, 16)
        Me.chkOptTitle.TabIndex = 0
        Me.chkOptTitle.Text = "タイトル行の挿入"
        Me.chkOptTitle.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtExpFile)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.cmdExpFile)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 141)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(592, 42)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "出力ファイル"
        '
        'lblMess
        '
        Me.lblMess.AcceptsReturn = True
        Me.lblMess.BackColor = System.Drawing.SystemColors.Control
        Me.lblMess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblMess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMess.Location = New System.Drawing.Point(14, 210)
        Me.lblMess.MaxLength = 0
        Me.lblMess.Multiline = True
        Me.lblMess.Name = "lblMess"
        Me.lblMess.ReadOnly = True
        Me.lblMess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMess.Size = New System.Drawing.Size(403, 17)
        Me.lblMess.TabIndex = 6
        Me.lblMess.TabStop = False
        '
        'frmSQLCmdExp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 226)
        Me.Controls.Add(Me.lblMess)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.proBar)
        Me.Controls.Add(Me.cmdExp)
        Me.Controls.Add(Me.cmdEnd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSQLCmdExp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSQLCmdExp"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdExp As System.Windows.Forms.Button
    Public WithEvents cmdEnd As System.Windows.Forms.Button
    Friend WithEvents proBar As System.Windows.Forms.ProgressBar
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents TextBox2 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents cmdExpFile As System.Windows.Forms.Button
    Public WithEvents txtExpFile As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoExpCob As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExpSch As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExpIns As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExpXls As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExpDat As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExpCsv As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOptSemi As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptCrlf As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptZerSet As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptRtrim As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptLtrim As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptQuoChr As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptTitle As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOptQuoNum As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptZerCut As System.Windows.Forms.CheckBox
    Public WithEvents lblMess As System.Windows.Forms.TextBox
    Friend WithEvents CDlgSave As System.Windows.Forms.SaveFileDialog
End Class
