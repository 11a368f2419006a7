<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAssign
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
        Me.grpKind = New System.Windows.Forms.GroupBox
        Me.rbKind1 = New System.Windows.Forms.RadioButton
        Me.rbKind2 = New System.Windows.Forms.RadioButton
        Me.rbKind3 = New System.Windows.Forms.RadioButton
        Me.lblEntry = New System.Windows.Forms.Label
        Me.clbEntry = New System.Windows.Forms.CheckedListBox
        Me.lblSection = New System.Windows.Forms.Label
        Me.lbSection = New System.Windows.Forms.ListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpKind.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpKind
        '
        Me.grpKind.Controls.Add(Me.rbKind1)
        Me.grpKind.Controls.Add(Me.rbKind2)
        Me.grpKind.Controls.Add(Me.rbKind3)
        Me.grpKind.Location = New System.Drawing.Point(12, 12)
        Me.grpKind.Name = "grpKind"
        Me.grpKind.Size = New System.Drawing.Size(336, 48)
        Me.grpKind.TabIndex = 0
        Me.grpKind.TabStop = False
        Me.grpKind.Text = "指定種別"
        '
        'rbKind1
        '
        Me.rbKind1.AutoSize = True
        Me.rbKind1.Checked = True
        Me.rbKind1.Location = New System.Drawing.Point(12, 20)
        Me.rbKind1.Name = "rbKind1"
        Me.rbKind1.TabIndex = 0
        Me.rbKind1.TabStop = True
        Me.rbKind1.Text = "個別指定"
        '
        'rbKind2
        '
        Me.rbKind2.AutoSize = True
        Me.rbKind2.Location = New System.Drawing.Point(120, 20)
        Me.rbKind2.Name = "rbKind2"
        Me.rbKind2.TabIndex = 1
        Me.rbKind2.Text = "部署指定"
        '
        'rbKind3
        '
        Me.rbKind3.AutoSize = True
        Me.rbKind3.Location = New System.Drawing.Point(228, 20)
        Me.rbKind3.Name = "rbKind3"
        Me.rbKind3.TabIndex = 2
        Me.rbKind3.Text = "全部署"
        '
        'lblEntry
        '
        Me.lblEntry.AutoSize = True
        Me.lblEntry.Location = New System.Drawing.Point(12, 70)
        Me.lblEntry.Name = "lblEntry"
        Me.lblEntry.TabIndex = 1
        '
        'clbEntry
        '
        Me.clbEntry.CheckOnClick = True
        Me.clbEntry.Location = New System.Drawing.Point(12, 86)
        Me.clbEntry.Name = "clbEntry"
        Me.clbEntry.Size = New System.Drawing.Size(160, 180)
        Me.clbEntry.TabIndex = 2
        '
        'lblSection
        '
        Me.lblSection.AutoSize = True
        Me.lblSection.Location = New System.Drawing.Point(188, 70)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.TabIndex = 3
        Me.lblSection.Text = "部署"
        '
        'lbSection
        '
        Me.lbSection.Location = New System.Drawing.Point(188, 86)
        Me.lbSection.Name = "lbSection"
        Me.lbSection.Size = New System.Drawing.Size(160, 180)
        Me.lbSection.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(192, 276)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(273, 276)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        '
        'frmAssign
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(360, 311)
        Me.Controls.Add(Me.grpKind)
        Me.Controls.Add(Me.lblEntry)
        Me.Controls.Add(Me.clbEntry)
        Me.Controls.Add(Me.lblSection)
        Me.Controls.Add(Me.lbSection)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAssign"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.grpKind.ResumeLayout(False)
        Me.grpKind.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpKind As System.Windows.Forms.GroupBox
    Friend WithEvents rbKind1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbKind2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbKind3 As System.Windows.Forms.RadioButton
    Friend WithEvents lblEntry As System.Windows.Forms.Label
    Friend WithEvents clbEntry As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents lbSection As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
