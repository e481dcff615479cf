<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FDA02004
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
        Me.webDensoCheckInfo = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'webDensoCheckInfo
        '
        Me.webDensoCheckInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.webDensoCheckInfo.Location = New System.Drawing.Point(8, 7)
        Me.webDensoCheckInfo.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webDensoCheckInfo.Name = "webDensoCheckInfo"
        Me.webDensoCheckInfo.Size = New System.Drawing.Size(800, 590)
        Me.webDensoCheckInfo.TabIndex = 0
        '
        'FDA02004
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(816, 605)
        Me.Controls.Add(Me.webDensoCheckInfo)
        Me.Name = "FDA02004"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "伝送事前チェック情報"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents webDensoCheckInfo As System.Windows.Forms.WebBrowser
End Class
