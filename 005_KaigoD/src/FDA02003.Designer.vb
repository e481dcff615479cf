<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FDA02003
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FDA02003))
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.frmUserInfo_i = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.chkSilentMode = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPassWord_i = New System.Windows.Forms.TextBox
        Me.txtUserId_i = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.frmJigyosyoSet = New System.Windows.Forms.GroupBox
        Me.lsvJigyosyo = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.cmdJigyosyoDel = New System.Windows.Forms.Button
        Me.cmdJigyosyoAdd = New System.Windows.Forms.Button
        Me.JigyosyoNo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.frmAutoRcvSetting = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.numAutoRcvInterval = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkAutoRcv = New System.Windows.Forms.CheckBox
        Me.chkStartupRcv = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frmUserInfo_i.SuspendLayout()
        Me.frmJigyosyoSet.SuspendLayout()
        Me.frmAutoRcvSetting.SuspendLayout()
        CType(Me.numAutoRcvInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(564, 5)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(91, 34)
        Me.cmdHelp.TabIndex = 13
        Me.cmdHelp.Tag = "BT05"
        Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(547, 496)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(108, 35)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(424, 496)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(108, 35)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "O  K"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmUserInfo_i
        '
        Me.frmUserInfo_i.Controls.Add(Me.Label1)
        Me.frmUserInfo_i.Controls.Add(Me.Label6)
        Me.frmUserInfo_i.Controls.Add(Me.chkSilentMode)
        Me.frmUserInfo_i.Controls.Add(Me.Label5)
        Me.frmUserInfo_i.Controls.Add(Me.txtPassWord_i)
        Me.frmUserInfo_i.Controls.Add(Me.txtUserId_i)
        Me.frmUserInfo_i.Controls.Add(Me.Label3)
        Me.frmUserInfo_i.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.frmUserInfo_i.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmUserInfo_i.Location = New System.Drawing.Point(18, 37)
        Me.frmUserInfo_i.Name = "frmUserInfo_i"
        Me.frmUserInfo_i.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmUserInfo_i.Size = New System.Drawing.Size(637, 170)
        Me.frmUserInfo_i.TabIndex = 14
        Me.frmUserInfo_i.TabStop = False
        Me.frmUserInfo_i.Text = "ユーザ情報"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(274, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(333, 45)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "電子請求受付システムにログインする際に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "使用するパスワードを入力します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※" & _
            "パスワードを変更した場合は、こちらも修正してください"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(274, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(344, 45)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "「電子請求登録結果に関するお知らせ」に記載されている" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "KJから始まる14桁のユーザID、または" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "HDから始まる12桁のユーザIDを" & _
            "入力します"
        '
        'chkSilentMode
        '
        Me.chkSilentMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSilentMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSilentMode.Location = New System.Drawing.Point(23, 83)
        Me.chkSilentMode.Name = "chkSilentMode"
        Me.chkSilentMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSilentMode.Size = New System.Drawing.Size(608, 19)
        Me.chkSilentMode.TabIndex = 2
        Me.chkSilentMode.Text = "送受信中は確認メッセージの表示を省略する（送受信完了やエラーのメッセージは表示さ" & _
            "れます）"
        Me.chkSilentMode.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(20, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(64, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "パスワード"
        '
        'txtPassWord_i
        '
        Me.txtPassWord_i.AcceptsReturn = True
        Me.txtPassWord_i.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassWord_i.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassWord_i.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassWord_i.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassWord_i.Location = New System.Drawing.Point(107, 108)
        Me.txtPassWord_i.MaxLength = 0
        Me.txtPassWord_i.Name = "txtPassWord_i"
        Me.txtPassWord_i.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord_i.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassWord_i.Size = New System.Drawing.Size(155, 22)
        Me.txtPassWord_i.TabIndex = 3
        '
        'txtUserId_i
        '
        Me.txtUserId_i.AcceptsReturn = True
        Me.txtUserId_i.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserId_i.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserId_i.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId_i.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserId_i.Location = New System.Drawing.Point(107, 24)
        Me.txtUserId_i.MaxLength = 14
        Me.txtUserId_i.Name = "txtUserId_i"
        Me.txtUserId_i.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserId_i.Size = New System.Drawing.Size(155, 22)
        Me.txtUserId_i.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(20, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(58, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "ユーザＩＤ"
        '
        'frmJigyosyoSet
        '
        Me.frmJigyosyoSet.Controls.Add(Me.lsvJigyosyo)
        Me.frmJigyosyoSet.Controls.Add(Me.cmdJigyosyoDel)
        Me.frmJigyosyoSet.Controls.Add(Me.cmdJigyosyoAdd)
        Me.frmJigyosyoSet.Controls.Add(Me.JigyosyoNo)
        Me.frmJigyosyoSet.Controls.Add(Me.Label4)
        Me.frmJigyosyoSet.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.frmJigyosyoSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmJigyosyoSet.Location = New System.Drawing.Point(18, 357)
        Me.frmJigyosyoSet.Name = "frmJigyosyoSet"
        Me.frmJigyosyoSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmJigyosyoSet.Size = New System.Drawing.Size(637, 130)
        Me.frmJigyosyoSet.TabIndex = 16
        Me.frmJigyosyoSet.TabStop = False
        Me.frmJigyosyoSet.Text = "事業所設定"
        '
        'lsvJigyosyo
        '
        Me.lsvJigyosyo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lsvJigyosyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lsvJigyosyo.FullRowSelect = True
        Me.lsvJigyosyo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lsvJigyosyo.HideSelection = False
        Me.lsvJigyosyo.Location = New System.Drawing.Point(355, 24)
        Me.lsvJigyosyo.MultiSelect = False
        Me.lsvJigyosyo.Name = "lsvJigyosyo"
        Me.lsvJigyosyo.Size = New System.Drawing.Size(166, 92)
        Me.lsvJigyosyo.TabIndex = 10
        Me.lsvJigyosyo.UseCompatibleStateImageBehavior = False
        Me.lsvJigyosyo.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 90
        '
        'cmdJigyosyoDel
        '
        Me.cmdJigyosyoDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdJigyosyoDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdJigyosyoDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdJigyosyoDel.Image = CType(resources.GetObject("cmdJigyosyoDel.Image"), System.Drawing.Image)
        Me.cmdJigyosyoDel.Location = New System.Drawing.Point(292, 59)
        Me.cmdJigyosyoDel.Name = "cmdJigyosyoDel"
        Me.cmdJigyosyoDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdJigyosyoDel.Size = New System.Drawing.Size(33, 29)
        Me.cmdJigyosyoDel.TabIndex = 9
        Me.cmdJigyosyoDel.UseVisualStyleBackColor = False
        '
        'cmdJigyosyoAdd
        '
        Me.cmdJigyosyoAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdJigyosyoAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdJigyosyoAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdJigyosyoAdd.Image = CType(resources.GetObject("cmdJigyosyoAdd.Image"), System.Drawing.Image)
        Me.cmdJigyosyoAdd.Location = New System.Drawing.Point(292, 23)
        Me.cmdJigyosyoAdd.Name = "cmdJigyosyoAdd"
        Me.cmdJigyosyoAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdJigyosyoAdd.Size = New System.Drawing.Size(33, 29)
        Me.cmdJigyosyoAdd.TabIndex = 8
        Me.cmdJigyosyoAdd.UseVisualStyleBackColor = False
        '
        'JigyosyoNo
        '
        Me.JigyosyoNo.AcceptsReturn = True
        Me.JigyosyoNo.BackColor = System.Drawing.SystemColors.Window
        Me.JigyosyoNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.JigyosyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JigyosyoNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.JigyosyoNo.Location = New System.Drawing.Point(107, 24)
        Me.JigyosyoNo.MaxLength = 10
        Me.JigyosyoNo.Name = "JigyosyoNo"
        Me.JigyosyoNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JigyosyoNo.Size = New System.Drawing.Size(155, 22)
        Me.JigyosyoNo.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(20, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(82, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "事業所番号"
        '
        'frmAutoRcvSetting
        '
        Me.frmAutoRcvSetting.Controls.Add(Me.Label8)
        Me.frmAutoRcvSetting.Controls.Add(Me.numAutoRcvInterval)
        Me.frmAutoRcvSetting.Controls.Add(Me.Label7)
        Me.frmAutoRcvSetting.Controls.Add(Me.chkAutoRcv)
        Me.frmAutoRcvSetting.Controls.Add(Me.chkStartupRcv)
        Me.frmAutoRcvSetting.Controls.Add(Me.Label2)
        Me.frmAutoRcvSetting.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.frmAutoRcvSetting.Location = New System.Drawing.Point(18, 213)
        Me.frmAutoRcvSetting.Name = "frmAutoRcvSetting"
        Me.frmAutoRcvSetting.Size = New System.Drawing.Size(637, 138)
        Me.frmAutoRcvSetting.TabIndex = 15
        Me.frmAutoRcvSetting.TabStop = False
        Me.frmAutoRcvSetting.Text = "自動受信設定"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(180, 108)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(119, 15)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "分（全ユーザ共通）"
        '
        'numAutoRcvInterval
        '
        Me.numAutoRcvInterval.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numAutoRcvInterval.Location = New System.Drawing.Point(115, 105)
        Me.numAutoRcvInterval.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numAutoRcvInterval.Name = "numAutoRcvInterval"
        Me.numAutoRcvInterval.Size = New System.Drawing.Size(60, 22)
        Me.numAutoRcvInterval.TabIndex = 6
        Me.numAutoRcvInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numAutoRcvInterval.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(42, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(67, 15)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "受信間隔"
        '
        'chkAutoRcv
        '
        Me.chkAutoRcv.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoRcv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoRcv.Location = New System.Drawing.Point(23, 78)
        Me.chkAutoRcv.Name = "chkAutoRcv"
        Me.chkAutoRcv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoRcv.Size = New System.Drawing.Size(594, 19)
        Me.chkAutoRcv.TabIndex = 5
        Me.chkAutoRcv.Text = "一定間隔で自動受信する（受信完了のメッセージは表示されません）"
        Me.chkAutoRcv.UseVisualStyleBackColor = False
        '
        'chkStartupRcv
        '
        Me.chkStartupRcv.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStartupRcv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStartupRcv.Location = New System.Drawing.Point(23, 50)
        Me.chkStartupRcv.Name = "chkStartupRcv"
        Me.chkStartupRcv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStartupRcv.Size = New System.Drawing.Size(594, 19)
        Me.chkStartupRcv.TabIndex = 4
        Me.chkStartupRcv.Text = "ソフト起動時に自動受信する（受信完了のメッセージは表示されません）"
        Me.chkStartupRcv.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(112, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(20, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(532, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "「送受信中は確認メッセージの表示を省略する」にチェックすると、自動受信が設定できます"
        '
        'FDA02003
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(674, 540)
        Me.ControlBox = False
        Me.Controls.Add(Me.frmAutoRcvSetting)
        Me.Controls.Add(Me.frmJigyosyoSet)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.frmUserInfo_i)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FDA02003"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "設定追加"
        Me.frmUserInfo_i.ResumeLayout(False)
        Me.frmUserInfo_i.PerformLayout()
        Me.frmJigyosyoSet.ResumeLayout(False)
        Me.frmJigyosyoSet.PerformLayout()
        Me.frmAutoRcvSetting.ResumeLayout(False)
        Me.frmAutoRcvSetting.PerformLayout()
        CType(Me.numAutoRcvInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents frmUserInfo_i As System.Windows.Forms.GroupBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents chkSilentMode As System.Windows.Forms.CheckBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txtPassWord_i As System.Windows.Forms.TextBox
    Public WithEvents txtUserId_i As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents frmJigyosyoSet As System.Windows.Forms.GroupBox
    Friend WithEvents lsvJigyosyo As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Public WithEvents cmdJigyosyoDel As System.Windows.Forms.Button
    Public WithEvents cmdJigyosyoAdd As System.Windows.Forms.Button
    Public WithEvents JigyosyoNo As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents frmAutoRcvSetting As System.Windows.Forms.GroupBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents numAutoRcvInterval As System.Windows.Forms.NumericUpDown
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents chkAutoRcv As System.Windows.Forms.CheckBox
    Public WithEvents chkStartupRcv As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
