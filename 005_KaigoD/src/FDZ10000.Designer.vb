<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FDZ10000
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.cmd_print = New System.Windows.Forms.Button
        Me.cmd_copy = New System.Windows.Forms.Button
        Me.cmd_ok = New System.Windows.Forms.Button
        Me.cmd_serialnoregist = New System.Windows.Forms.Button
        Me.cmd_LogCopy = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(513, 340)
        Me.WebBrowser1.TabIndex = 5
        Me.WebBrowser1.TabStop = False
        '
        'cmd_print
        '
        Me.cmd_print.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_print.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_print.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_print.Location = New System.Drawing.Point(524, 70)
        Me.cmd_print.Name = "cmd_print"
        Me.cmd_print.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_print.Size = New System.Drawing.Size(125, 29)
        Me.cmd_print.TabIndex = 3
        Me.cmd_print.Text = "問い合わせ票印刷"
        Me.cmd_print.UseVisualStyleBackColor = False
        '
        'cmd_copy
        '
        Me.cmd_copy.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_copy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_copy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_copy.Location = New System.Drawing.Point(524, 161)
        Me.cmd_copy.Name = "cmd_copy"
        Me.cmd_copy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_copy.Size = New System.Drawing.Size(125, 29)
        Me.cmd_copy.TabIndex = 4
        Me.cmd_copy.Text = "環境情報コピー"
        Me.cmd_copy.UseVisualStyleBackColor = False
        '
        'cmd_ok
        '
        Me.cmd_ok.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_ok.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_ok.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_ok.Location = New System.Drawing.Point(524, 296)
        Me.cmd_ok.Name = "cmd_ok"
        Me.cmd_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_ok.Size = New System.Drawing.Size(125, 29)
        Me.cmd_ok.TabIndex = 1
        Me.cmd_ok.Text = "閉じる"
        Me.cmd_ok.UseVisualStyleBackColor = False
        '
        'cmd_serialnoregist
        '
        Me.cmd_serialnoregist.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_serialnoregist.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_serialnoregist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_serialnoregist.Location = New System.Drawing.Point(524, 15)
        Me.cmd_serialnoregist.Name = "cmd_serialnoregist"
        Me.cmd_serialnoregist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_serialnoregist.Size = New System.Drawing.Size(125, 29)
        Me.cmd_serialnoregist.TabIndex = 2
        Me.cmd_serialnoregist.Text = "シリアルナンバー登録"
        Me.cmd_serialnoregist.UseVisualStyleBackColor = False
        '
        'cmd_LogCopy
        '
        Me.cmd_LogCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_LogCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_LogCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_LogCopy.Location = New System.Drawing.Point(524, 229)
        Me.cmd_LogCopy.Name = "cmd_LogCopy"
        Me.cmd_LogCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_LogCopy.Size = New System.Drawing.Size(125, 29)
        Me.cmd_LogCopy.TabIndex = 5
        Me.cmd_LogCopy.Text = "ログファイル採取"
        Me.cmd_LogCopy.UseVisualStyleBackColor = False
        '
        'FDZ10000
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(661, 348)
        Me.Controls.Add(Me.cmd_LogCopy)
        Me.Controls.Add(Me.cmd_serialnoregist)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.cmd_print)
        Me.Controls.Add(Me.cmd_copy)
        Me.Controls.Add(Me.cmd_ok)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FDZ10000"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "サポート情報"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Public WithEvents cmd_print As System.Windows.Forms.Button
    Public WithEvents cmd_copy As System.Windows.Forms.Button
    Public WithEvents cmd_ok As System.Windows.Forms.Button
    Public WithEvents cmd_serialnoregist As System.Windows.Forms.Button
    Public WithEvents cmd_LogCopy As System.Windows.Forms.Button
End Class
