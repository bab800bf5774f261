<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSQLCmdData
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLCmdData))
        Me.grdData = New System.Windows.Forms.DataGridView
        Me.picPanel = New System.Windows.Forms.Panel
        Me.txtMess = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.データフィルタToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.追加フィルタToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.データソートToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.追加ソートToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ＬＩＮＱコマンドToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.データエクスポートToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picPanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdData
        '
        Me.grdData.AllowUserToAddRows = False
        Me.grdData.AllowUserToDeleteRows = False
        Me.grdData.AllowUserToOrderColumns = True
        Me.grdData.AllowUserToResizeRows = False
        Me.grdData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdData.Location = New System.Drawing.Point(0, 1)
        Me.grdData.MultiSelect = False
        Me.grdData.Name = "grdData"
        Me.grdData.ReadOnly = True
        Me.grdData.RowTemplate.Height = 21
        Me.grdData.Size = New System.Drawing.Size(780, 468)
        Me.grdData.TabIndex = 0
        '
        'picPanel
        '
        Me.picPanel.BackColor = System.Drawing.SystemColors.Control
        Me.picPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPanel.Controls.Add(Me.txtMess)
        Me.picPanel.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picPanel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picPanel.Location = New System.Drawing.Point(0, 471)
        Me.picPanel.Name = "picPanel"
        Me.picPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPanel.Size = New System.Drawing.Size(779, 25)
        Me.picPanel.TabIndex = 1
        Me.picPanel.TabStop = True
        '
        'txtMess
        '
        Me.txtMess.AcceptsReturn = True
        Me.txtMess.BackColor = System.Drawing.SystemColors.Menu
        Me.txtMess.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMess.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMess.Location = New System.Drawing.Point(8, 3)
        Me.txtMess.MaxLength = 0
        Me.txtMess.Name = "txtMess"
        Me.txtMess.ReadOnly = True
        Me.txtMess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMess.Size = New System.Drawing.Size(760, 12)
        Me.txtMess.TabIndex = 2
        Me.txtMess.Text = "9999999/9999999ﾚｺｰﾄﾞ    99999ﾊﾞｲﾄ/1ﾚｺｰﾄﾞ    X(999)    日本語日本語日本語日本語日本語日本語日本語日本語"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.データフィルタToolStripMenuItem, Me.追加フィルタToolStripMenuItem, Me.ToolStripMenuItem1, Me.データソートToolStripMenuItem, Me.追加ソートToolStripMenuItem, Me.ToolStripSeparator1, Me.ＬＩＮＱコマンドToolStripMenuItem, Me.ToolStripSeparator2, Me.データエクスポートToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(197, 176)
        '
        'データフィルタToolStripMenuItem
        '
        Me.データフィルタToolStripMenuItem.Name = "データフィルタToolStripMenuItem"
        Me.データフィルタToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.データフィルタToolStripMenuItem.Text = "データフィルタ (Ctrl+F)"
        '
        '追加フィルタToolStripMenuItem
        '
        Me.追加フィルタToolStripMenuItem.Name = "追加フィルタToolStripMenuItem"
        Me.追加フィルタToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.追加フィルタToolStripMenuItem.Text = "追加フィルタ (Shift+F)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(173, 6)
        '
        'データソートToolStripMenuItem
        '
        Me.データソートToolStripMenuItem.Name = "データソートToolStripMenuItem"
        Me.データソートToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.データソートToolStripMenuItem.Text = "データソート (Ctrl+S)"
        '
        '追加ソートToolStripMenuItem
        '
        Me.追加ソートToolStripMenuItem.Name = "追加ソートToolStripMenuItem"
        Me.追加ソートToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.追加ソートToolStripMenuItem.Text = "追加ソート (Shift+S)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(173, 6)
        '
        'ＬＩＮＱコマンドToolStripMenuItem
        '
        Me.ＬＩＮＱコマンドToolStripMenuItem.Name = "ＬＩＮＱコマンドToolStripMenuItem"
        Me.ＬＩＮＱコマンドToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.ＬＩＮＱコマンドToolStripMenuItem.Text = "ＬＩＮＱコマンド (Ctrl+L)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(173, 6)
        '
        'データエクスポートToolStripMenuItem
        '
        Me.データエクスポートToolStripMenuItem.Name = "データエクスポートToolStripMenuItem"
        Me.データエクスポートToolStripMenuItem.Size = New System.Drawing.Size(196, 22)
        Me.データエクスポートToolStripMenuItem.Text = "データエクスポート (Ctrl+E)"
        '
        'frmSQLCmdData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 496)
        Me.Controls.Add(Me.grdData)
        Me.Controls.Add(Me.picPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmSQLCmdData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSQLCmdData"
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picPanel.ResumeLayout(False)
        Me.picPanel.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdData As System.Windows.Forms.DataGridView
    Public WithEvents picPanel As System.Windows.Forms.Panel
    Public WithEvents txtMess As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents データフィルタToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 追加フィルタToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents データソートToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 追加ソートToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ＬＩＮＱコマンドToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents データエクスポートToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
End Class
