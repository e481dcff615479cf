<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FDA06001
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
    'Form は Dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Friend WithEvents lblDefFolder As System.Windows.Forms.Label
	Friend WithEvents cmbDrive As System.Windows.Forms.ComboBox
	Friend WithEvents rdoSelDrv As System.Windows.Forms.RadioButton
	Friend WithEvents rdoSelDef As System.Windows.Forms.RadioButton
	Friend WithEvents cmbDateTime As System.Windows.Forms.ComboBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Public WithEvents cmdHelpOpen As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FDA06001))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.lblDefFolder = New System.Windows.Forms.Label()
        Me.cmbDrive = New System.Windows.Forms.ComboBox()
        Me.rdoSelDrv = New System.Windows.Forms.RadioButton()
        Me.rdoSelDef = New System.Windows.Forms.RadioButton()
        Me.cmbDateTime = New System.Windows.Forms.ComboBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.cmdHelpOpen = New System.Windows.Forms.Button()
        Me.Frame5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.lblDefFolder)
        Me.Frame5.Controls.Add(Me.cmbDrive)
        Me.Frame5.Controls.Add(Me.rdoSelDrv)
        Me.Frame5.Controls.Add(Me.rdoSelDef)
        Me.Frame5.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame5.Location = New System.Drawing.Point(12, 45)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame5.Size = New System.Drawing.Size(450, 91)
        Me.Frame5.TabIndex = 4
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "保存先"
        '
        'lblDefFolder
        '
        Me.lblDefFolder.BackColor = System.Drawing.Color.White
        Me.lblDefFolder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDefFolder.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDefFolder.Location = New System.Drawing.Point(150, 24)
        Me.lblDefFolder.Name = "lblDefFolder"
        Me.lblDefFolder.Size = New System.Drawing.Size(285, 20)
        Me.lblDefFolder.TabIndex = 6
        Me.lblDefFolder.Text = "ここに既定フォルダのパスを表示"
        Me.lblDefFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDrive
        '
        Me.cmbDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDrive.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbDrive.FormattingEnabled = True
        Me.cmbDrive.Location = New System.Drawing.Point(150, 54)
        Me.cmbDrive.Name = "cmbDrive"
        Me.cmbDrive.Size = New System.Drawing.Size(141, 23)
        Me.cmbDrive.TabIndex = 5
        '
        'rdoSelDrv
        '
        Me.rdoSelDrv.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSelDrv.Location = New System.Drawing.Point(12, 55)
        Me.rdoSelDrv.Name = "rdoSelDrv"
        Me.rdoSelDrv.Size = New System.Drawing.Size(98, 20)
        Me.rdoSelDrv.TabIndex = 4
        Me.rdoSelDrv.Text = "外部媒体"
        Me.rdoSelDrv.UseVisualStyleBackColor = True
        '
        'rdoSelDef
        '
        Me.rdoSelDef.Checked = True
        Me.rdoSelDef.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSelDef.Location = New System.Drawing.Point(12, 24)
        Me.rdoSelDef.Name = "rdoSelDef"
        Me.rdoSelDef.Size = New System.Drawing.Size(134, 20)
        Me.rdoSelDef.TabIndex = 4
        Me.rdoSelDef.TabStop = True
        Me.rdoSelDef.Text = "既定フォルダ"
        Me.rdoSelDef.UseVisualStyleBackColor = True
        '
        'cmbDateTime
        '
        Me.cmbDateTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateTime.FormattingEnabled = True
        Me.cmbDateTime.Location = New System.Drawing.Point(91, 152)
        Me.cmbDateTime.Name = "cmbDateTime"
        Me.cmbDateTime.Size = New System.Drawing.Size(288, 23)
        Me.cmbDateTime.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Blue
        Me.cmdCancel.Location = New System.Drawing.Point(354, 191)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(108, 35)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOk.ForeColor = System.Drawing.Color.Blue
        Me.cmdOk.Location = New System.Drawing.Point(240, 191)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(108, 35)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "実行"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'lblDateTime
        '
        Me.lblDateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDateTime.ForeColor = System.Drawing.Color.Blue
        Me.lblDateTime.Location = New System.Drawing.Point(12, 152)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(72, 23)
        Me.lblDateTime.TabIndex = 23
        Me.lblDateTime.Text = "対象日付"
        Me.lblDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdHelpOpen
        '
        Me.cmdHelpOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelpOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelpOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelpOpen.Image = CType(resources.GetObject("cmdHelpOpen.Image"), System.Drawing.Image)
        Me.cmdHelpOpen.Location = New System.Drawing.Point(371, 10)
        Me.cmdHelpOpen.Name = "cmdHelpOpen"
        Me.cmdHelpOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelpOpen.Size = New System.Drawing.Size(91, 34)
        Me.cmdHelpOpen.TabIndex = 6
        Me.cmdHelpOpen.Tag = "BT06"
        Me.cmdHelpOpen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdHelpOpen.UseVisualStyleBackColor = False
        '
        'FDA06001
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(474, 240)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdHelpOpen)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.cmbDateTime)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblDateTime)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FDA06001"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "バックアップリストア"
        Me.Frame5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
