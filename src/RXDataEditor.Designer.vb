<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RXDataEditor
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的。
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RXDataEditor))
        Me.ctxmenuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.collapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.expand = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtEditor = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.tsmFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOpenDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.staMain = New System.Windows.Forms.StatusStrip()
        Me.lblProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pbrProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblDir = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ctxmenuTree.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.staMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ctxmenuTree
        '
        Me.ctxmenuTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.collapse, Me.expand})
        Me.ctxmenuTree.Name = "ctxmenuTree"
        Me.ctxmenuTree.Size = New System.Drawing.Size(125, 48)
        '
        'collapse
        '
        Me.collapse.Name = "collapse"
        Me.collapse.Size = New System.Drawing.Size(124, 22)
        Me.collapse.Text = "全部折叠"
        '
        'expand
        '
        Me.expand.Name = "expand"
        Me.expand.Size = New System.Drawing.Size(124, 22)
        Me.expand.Text = "全部展开"
        '
        'txtEditor
        '
        Me.txtEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEditor.Location = New System.Drawing.Point(3, 0)
        Me.txtEditor.Multiline = True
        Me.txtEditor.Name = "txtEditor"
        Me.txtEditor.Size = New System.Drawing.Size(340, 389)
        Me.txtEditor.TabIndex = 3
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmFile, Me.tsmAbout})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(584, 25)
        Me.mnuMain.TabIndex = 5
        Me.mnuMain.Text = "MenuStrip1"
        '
        'tsmFile
        '
        Me.tsmFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmOpenDir, Me.tsmSaveAll})
        Me.tsmFile.Name = "tsmFile"
        Me.tsmFile.Size = New System.Drawing.Size(44, 21)
        Me.tsmFile.Text = "文件"
        '
        'tsmOpenDir
        '
        Me.tsmOpenDir.Name = "tsmOpenDir"
        Me.tsmOpenDir.Size = New System.Drawing.Size(148, 22)
        Me.tsmOpenDir.Text = "打开文件夹"
        '
        'tsmSaveAll
        '
        Me.tsmSaveAll.Enabled = False
        Me.tsmSaveAll.Name = "tsmSaveAll"
        Me.tsmSaveAll.Size = New System.Drawing.Size(148, 22)
        Me.tsmSaveAll.Text = "保存全部修改"
        '
        'tsmAbout
        '
        Me.tsmAbout.Name = "tsmAbout"
        Me.tsmAbout.Size = New System.Drawing.Size(44, 21)
        Me.tsmAbout.Text = "关于"
        '
        'tree
        '
        Me.tree.ContextMenuStrip = Me.ctxmenuTree
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.Location = New System.Drawing.Point(0, 0)
        Me.tree.Name = "tree"
        Me.tree.Size = New System.Drawing.Size(236, 389)
        Me.tree.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 28)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tree)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtEditor)
        Me.SplitContainer1.Size = New System.Drawing.Size(584, 389)
        Me.SplitContainer1.SplitterDistance = 236
        Me.SplitContainer1.TabIndex = 6
        '
        'btnClear
        '
        Me.btnClear.Enabled = False
        Me.btnClear.Location = New System.Drawing.Point(244, 2)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(92, 23)
        Me.btnClear.TabIndex = 4
        Me.btnClear.Text = "清除当前备注"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'staMain
        '
        Me.staMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblProgress, Me.pbrProgress, Me.lblDir})
        Me.staMain.Location = New System.Drawing.Point(0, 420)
        Me.staMain.Name = "staMain"
        Me.staMain.Size = New System.Drawing.Size(584, 22)
        Me.staMain.TabIndex = 7
        Me.staMain.Text = "StatusStrip1"
        '
        'lblProgress
        '
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(32, 17)
        Me.lblProgress.Text = "就绪"
        '
        'pbrProgress
        '
        Me.pbrProgress.Name = "pbrProgress"
        Me.pbrProgress.Size = New System.Drawing.Size(100, 16)
        Me.pbrProgress.Step = 8
        '
        'lblDir
        '
        Me.lblDir.Name = "lblDir"
        Me.lblDir.Size = New System.Drawing.Size(92, 17)
        Me.lblDir.Text = "当前文件夹：无"
        '
        'RXDataEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 442)
        Me.Controls.Add(Me.staMain)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "RXDataEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RXDataEditor"
        Me.ctxmenuTree.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.staMain.ResumeLayout(False)
        Me.staMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEditor As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ctxmenuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents collapse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents expand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOpenDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tree As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents tsmAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents staMain As System.Windows.Forms.StatusStrip
    Friend WithEvents lblProgress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pbrProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblDir As System.Windows.Forms.ToolStripStatusLabel

End Class
