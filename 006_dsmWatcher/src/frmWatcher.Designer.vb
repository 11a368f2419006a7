<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWatcher
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWatcher))
        Me.tmEndReq = New System.Windows.Forms.Timer(Me.components)
        Me.tmEnd = New System.Windows.Forms.Timer(Me.components)
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEnd = New System.Windows.Forms.ToolStripMenuItem
        Me.tmAlive = New System.Windows.Forms.Timer(Me.components)
        Me.tmFileXV = New System.Windows.Forms.Timer(Me.components)
        Me.CMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmEndReq
        '
        Me.tmEndReq.Enabled = True
        Me.tmEndReq.Interval = 3000
        '
        'tmEnd
        '
        Me.tmEnd.Interval = 1000
        '
        'CMS
        '
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnd})
        Me.CMS.Name = "CMS"
        Me.CMS.Size = New System.Drawing.Size(119, 26)
        '
        'mnuEnd
        '
        Me.mnuEnd.Name = "mnuEnd"
        Me.mnuEnd.Size = New System.Drawing.Size(118, 22)
        Me.mnuEnd.Text = "終了(&X)"
        '
        'tmAlive
        '
        Me.tmAlive.Enabled = True
        Me.tmAlive.Interval = 1000
        '
        'tmFileXV
        '
        Me.tmFileXV.Interval = 3000
        '
        'frmWatcher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(42, 24)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWatcher"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.CMS.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmEndReq As System.Windows.Forms.Timer
    Friend WithEvents tmEnd As System.Windows.Forms.Timer
    Friend WithEvents CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmAlive As System.Windows.Forms.Timer
    Friend WithEvents tmFileXV As System.Windows.Forms.Timer

End Class
