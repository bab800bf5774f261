<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdPrt
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdPrt))
        Me.repDoc = New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Me.repView = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.lblMess = New System.Windows.Forms.TextBox()
        Me.cmdExec = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'repView
        '
        Me.repView.ActiveViewIndex = -1
        Me.repView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.repView.Location = New System.Drawing.Point(12, 12)
        Me.repView.Name = "repView"
        Me.repView.ReportSource = ""
        Me.repView.Size = New System.Drawing.Size(590, 362)
        Me.repView.TabIndex = 23
        '
        'lblMess
        '
        Me.lblMess.AcceptsReturn = True
        Me.lblMess.BackColor = System.Drawing.SystemColors.Control
        Me.lblMess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblMess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMess.Location = New System.Drawing.Point(18, 380)
        Me.lblMess.MaxLength = 0
        Me.lblMess.Multiline = True
        Me.lblMess.Name = "lblMess"
        Me.lblMess.ReadOnly = True
        Me.lblMess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMess.Size = New System.Drawing.Size(403, 41)
        Me.lblMess.TabIndex = 26
        Me.lblMess.TabStop = False
        '
        'cmdExec
        '
        Me.cmdExec.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExec.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExec.Location = New System.Drawing.Point(427, 386)
        Me.cmdExec.Name = "cmdExec"
        Me.cmdExec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExec.Size = New System.Drawing.Size(81, 25)
        Me.cmdExec.TabIndex = 24
        Me.cmdExec.Text = "印刷"
        Me.cmdExec.UseVisualStyleBackColor = False
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(515, 386)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(81, 25)
        Me.cmdEnd.TabIndex = 25
        Me.cmdEnd.Text = "終了"
        Me.cmdEnd.UseVisualStyleBackColor = False
        '
        'frmSQLCmdPrt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(614, 420)
        Me.Controls.Add(Me.lblMess)
        Me.Controls.Add(Me.cmdExec)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.repView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSQLCmdPrt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSQLCmdPrt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents repDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Friend WithEvents repView As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Public WithEvents lblMess As System.Windows.Forms.TextBox
    Public WithEvents cmdExec As System.Windows.Forms.Button
    Public WithEvents cmdEnd As System.Windows.Forms.Button
#End Region
End Class
