<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FDA02001
#Region "Windows フォーム デザイナによって生成されたコード "
	
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _cmdEdit_3 As System.Windows.Forms.Button
	Public WithEvents _cmdEdit_2 As System.Windows.Forms.Button
	Public WithEvents _cmdEdit_1 As System.Windows.Forms.Button
	Public WithEvents _cmdEdit_0 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Friend WithEvents lsvUser As System.Windows.Forms.ListView
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._cmdEdit_3 = New System.Windows.Forms.Button
		Me._cmdEdit_2 = New System.Windows.Forms.Button
		Me._cmdEdit_1 = New System.Windows.Forms.Button
		Me._cmdEdit_0 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.lsvUser = New System.Windows.Forms.ListView
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'_cmdEdit_3
		'
		Me._cmdEdit_3.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEdit_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEdit_3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._cmdEdit_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdEdit_3.Location = New System.Drawing.Point(216, 242)
		Me._cmdEdit_3.Name = "_cmdEdit_3"
		Me._cmdEdit_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEdit_3.Size = New System.Drawing.Size(108, 35)
		Me._cmdEdit_3.TabIndex = 5
		Me._cmdEdit_3.Text = "終　了"
		Me._cmdEdit_3.UseVisualStyleBackColor = False
		'
		'_cmdEdit_2
		'
		Me._cmdEdit_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEdit_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEdit_2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._cmdEdit_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdEdit_2.Location = New System.Drawing.Point(216, 95)
		Me._cmdEdit_2.Name = "_cmdEdit_2"
		Me._cmdEdit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEdit_2.Size = New System.Drawing.Size(108, 35)
		Me._cmdEdit_2.TabIndex = 4
		Me._cmdEdit_2.Text = "設定削除"
		Me._cmdEdit_2.UseVisualStyleBackColor = False
		'
		'_cmdEdit_1
		'
		Me._cmdEdit_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEdit_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEdit_1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._cmdEdit_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdEdit_1.Location = New System.Drawing.Point(216, 61)
		Me._cmdEdit_1.Name = "_cmdEdit_1"
		Me._cmdEdit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEdit_1.Size = New System.Drawing.Size(108, 35)
		Me._cmdEdit_1.TabIndex = 3
		Me._cmdEdit_1.Text = "設定変更"
		Me._cmdEdit_1.UseVisualStyleBackColor = False
		'
		'_cmdEdit_0
		'
		Me._cmdEdit_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdEdit_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdEdit_0.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._cmdEdit_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdEdit_0.Location = New System.Drawing.Point(216, 27)
		Me._cmdEdit_0.Name = "_cmdEdit_0"
		Me._cmdEdit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdEdit_0.Size = New System.Drawing.Size(108, 35)
		Me._cmdEdit_0.TabIndex = 2
		Me._cmdEdit_0.Text = "設定追加"
		Me._cmdEdit_0.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me.lsvUser)
		Me.Frame1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 8)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(192, 272)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "現在登録されているユーザ"
		'
		'lsvUser
		'
		Me.lsvUser.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lsvUser.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.lsvUser.HideSelection = False
		Me.lsvUser.Location = New System.Drawing.Point(3, 18)
		Me.lsvUser.MultiSelect = False
		Me.lsvUser.Name = "lsvUser"
		Me.lsvUser.Size = New System.Drawing.Size(186, 251)
		Me.lsvUser.TabIndex = 1
		Me.lsvUser.UseCompatibleStateImageBehavior = False
		Me.lsvUser.View = System.Windows.Forms.View.List
		'
		'FDA02001
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
		Me.ClientSize = New System.Drawing.Size(340, 292)
		Me.ControlBox = False
		Me.Controls.Add(Me._cmdEdit_3)
		Me.Controls.Add(Me._cmdEdit_2)
		Me.Controls.Add(Me._cmdEdit_1)
		Me.Controls.Add(Me._cmdEdit_0)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FDA02001"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "ユーザ設定"
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
