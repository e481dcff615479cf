Partial Class FDA01001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FDA01001))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSend = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRecieve = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSendCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrash = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuConnectTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTerm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPgDownLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualDownLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuManualOpen5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuQAOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNotificationOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSupport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpResult = New System.Windows.Forms.ToolStripMenuItem()
        Me.mErrtext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mMakeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.mResultDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpContact = New System.Windows.Forms.ToolStripMenuItem()
        Me.mSaveDalete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.mPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpContactPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mSavePrintDalete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactPrintDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpExchange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mExchangeDownLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.mExchangeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpTrash = New System.Windows.Forms.ToolStripMenuItem()
        Me.mReturnToOrigin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.mDeleteFromTrash = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpBefore = New System.Windows.Forms.ToolStripMenuItem()
        Me.mErrtext2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.mBeforeDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpSinsa = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpReUnlha = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.mpSinsaDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.mProgramDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlbMenu = New System.Windows.Forms.ToolStrip()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSend = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRecieve = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSendCancel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator_P = New System.Windows.Forms.ToolStripSeparator()
        Me.btnTrash = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnHelpOpen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.sstInfo = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmbJigyosyo = New System.Windows.Forms.ComboBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lsvInfo = New System.Windows.Forms.ListView()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.txt_Guide = New System.Windows.Forms.TextBox()
        Me.web_Guide = New System.Windows.Forms.WebBrowser()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.sbStatusBar_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbStatusBar_Panel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbStatusBar_Panel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sbStatusBar_Panel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mpResultContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mErrtextCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mMakeDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mResultDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpSinsaContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mpReUnlhaCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mpSinsaDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpContactContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mSaveDaleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mPrintCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpTrashContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mReturnToOriginCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mDeleteFromTrashCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpDeleteAllContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mpContactPContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mSavePrintDaleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactPrintCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.mContactPDeleteCont = New System.Windows.Forms.ToolStripMenuItem()
        Me.rdoAllMonth = New System.Windows.Forms.RadioButton()
        Me.rdoThreeMonth = New System.Windows.Forms.RadioButton()
        Me.TimerAutoRcv = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tab_Txt = New System.Windows.Forms.TabPage()
        Me.tab_Web_Txt = New System.Windows.Forms.TextBox()
        Me.tab_Web = New System.Windows.Forms.TabPage()
        Me.tab_Web_Browser = New System.Windows.Forms.WebBrowser()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tab_Web_Txt2 = New System.Windows.Forms.TextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.tlbMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.mpResultContextMenu.SuspendLayout()
        Me.mpSinsaContextMenu.SuspendLayout()
        Me.mpContactContextMenu.SuspendLayout()
        Me.mpTrashContextMenu.SuspendLayout()
        Me.mpDeleteAllContextMenu.SuspendLayout()
        Me.mpContactPContextMenu.SuspendLayout()
        Me.tab_Txt.SuspendLayout()
        Me.tab_Web.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.MenuStrip1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTool, Me.mnuHelp, Me.mpResult, Me.mpContact, Me.mpContactPrint, Me.mpExchange, Me.mpTrash, Me.mpBefore, Me.mpSinsa, Me.mpProgram, Me.mpDeleteAll})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(1016, 24)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSend, Me.mnuRecieve, Me.mnuSendCancel, Me.mnuSave, Me.mnuPrint, Me.mnuTrash, Me.ToolStripSeparator29, Me.mnuConnectTest, Me.ToolStripSeparator4, Me.mnuTerm})
        Me.mnuFile.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(79, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuSend
        '
        Me.mnuSend.Name = "mnuSend"
        Me.mnuSend.Size = New System.Drawing.Size(216, 22)
        Me.mnuSend.Text = "ファイル送信(&S)"
        '
        'mnuRecieve
        '
        Me.mnuRecieve.Name = "mnuRecieve"
        Me.mnuRecieve.Size = New System.Drawing.Size(216, 22)
        Me.mnuRecieve.Text = "受信(&R)"
        '
        'mnuSendCancel
        '
        Me.mnuSendCancel.Name = "mnuSendCancel"
        Me.mnuSendCancel.Size = New System.Drawing.Size(216, 22)
        Me.mnuSendCancel.Text = "送信データ取消(&D)"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(216, 22)
        Me.mnuSave.Text = "添付確認(&T)"
        '
        'mnuPrint
        '
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(216, 22)
        Me.mnuPrint.Text = "印刷(&P)"
        '
        'mnuTrash
        '
        Me.mnuTrash.Name = "mnuTrash"
        Me.mnuTrash.Size = New System.Drawing.Size(216, 22)
        Me.mnuTrash.Text = "ゴミ箱へ(&G)"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(213, 6)
        '
        'mnuConnectTest
        '
        Me.mnuConnectTest.Name = "mnuConnectTest"
        Me.mnuConnectTest.Size = New System.Drawing.Size(216, 22)
        Me.mnuConnectTest.Text = "接続確認テスト送信(&A)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(213, 6)
        '
        'mnuTerm
        '
        Me.mnuTerm.Name = "mnuTerm"
        Me.mnuTerm.Size = New System.Drawing.Size(216, 22)
        Me.mnuTerm.Text = "終了(&X)"
        '
        'mnuTool
        '
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUserSetting, Me.ToolStripSeparator14, Me.mnuBackup, Me.mnuRestore, Me.ToolStripSeparator16, Me.mnuPgDownLoad, Me.mnuManualDownLoad})
        Me.mnuTool.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuTool.Name = "mnuTool"
        Me.mnuTool.Size = New System.Drawing.Size(73, 20)
        Me.mnuTool.Text = "ツール(&T)"
        '
        'mnuUserSetting
        '
        Me.mnuUserSetting.Name = "mnuUserSetting"
        Me.mnuUserSetting.Size = New System.Drawing.Size(180, 22)
        Me.mnuUserSetting.Text = "ユーザ設定(&U)"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(177, 6)
        '
        'mnuBackup
        '
        Me.mnuBackup.Name = "mnuBackup"
        Me.mnuBackup.Size = New System.Drawing.Size(180, 22)
        Me.mnuBackup.Text = "バックアップ(&B)"
        '
        'mnuRestore
        '
        Me.mnuRestore.Name = "mnuRestore"
        Me.mnuRestore.Size = New System.Drawing.Size(180, 22)
        Me.mnuRestore.Text = "リストア(&R)"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(177, 6)
        '
        'mnuPgDownLoad
        '
        Me.mnuPgDownLoad.Name = "mnuPgDownLoad"
        Me.mnuPgDownLoad.Size = New System.Drawing.Size(180, 22)
        Me.mnuPgDownLoad.Text = "プログラム更新(&P)"
        '
        'mnuManualDownLoad
        '
        Me.mnuManualDownLoad.Name = "mnuManualDownLoad"
        Me.mnuManualDownLoad.Size = New System.Drawing.Size(180, 22)
        Me.mnuManualDownLoad.Text = "マニュアル更新(&M)"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManualOpen, Me.mnuQAOpen, Me.mnuNotificationOpen, Me.ToolStripSeparator10, Me.mnuVersion, Me.mnuSupport})
        Me.mnuHelp.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(74, 20)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuManualOpen
        '
        Me.mnuManualOpen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuManualOpen0, Me.mnuManualOpen1, Me.mnuManualOpen2, Me.mnuManualOpen3, Me.mnuManualOpen4, Me.mnuManualOpen5})
        Me.mnuManualOpen.Name = "mnuManualOpen"
        Me.mnuManualOpen.Size = New System.Drawing.Size(252, 22)
        Me.mnuManualOpen.Text = "マニュアル(&M)"
        '
        'mnuManualOpen0
        '
        Me.mnuManualOpen0.Name = "mnuManualOpen0"
        Me.mnuManualOpen0.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen0.Tag = "MN00"
        Me.mnuManualOpen0.Text = "０．はじめに"
        '
        'mnuManualOpen1
        '
        Me.mnuManualOpen1.Name = "mnuManualOpen1"
        Me.mnuManualOpen1.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen1.Tag = "MN01"
        Me.mnuManualOpen1.Text = "１．インストール後の設定"
        '
        'mnuManualOpen2
        '
        Me.mnuManualOpen2.Name = "mnuManualOpen2"
        Me.mnuManualOpen2.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen2.Tag = "MN02"
        Me.mnuManualOpen2.Text = "２．基本操作を覚えよう"
        '
        'mnuManualOpen3
        '
        Me.mnuManualOpen3.Name = "mnuManualOpen3"
        Me.mnuManualOpen3.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen3.Tag = "MN03"
        Me.mnuManualOpen3.Text = "３．さらに伝送通信ソフトを使いこなそう"
        '
        'mnuManualOpen4
        '
        Me.mnuManualOpen4.Name = "mnuManualOpen4"
        Me.mnuManualOpen4.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen4.Tag = "MN04"
        Me.mnuManualOpen4.Text = "４．困ったときには"
        '
        'mnuManualOpen5
        '
        Me.mnuManualOpen5.Name = "mnuManualOpen5"
        Me.mnuManualOpen5.Size = New System.Drawing.Size(299, 22)
        Me.mnuManualOpen5.Tag = "MN05"
        Me.mnuManualOpen5.Text = "５．付録"
        '
        'mnuQAOpen
        '
        Me.mnuQAOpen.Name = "mnuQAOpen"
        Me.mnuQAOpen.Size = New System.Drawing.Size(252, 22)
        Me.mnuQAOpen.Text = "Q＆A(&Q)"
        '
        'mnuNotificationOpen
        '
        Me.mnuNotificationOpen.Name = "mnuNotificationOpen"
        Me.mnuNotificationOpen.Size = New System.Drawing.Size(252, 22)
        Me.mnuNotificationOpen.Text = "介護伝送ソフトホームページ(&I)"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(249, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(252, 22)
        Me.mnuVersion.Text = "バージョン情報(&A)"
        '
        'mnuSupport
        '
        Me.mnuSupport.Name = "mnuSupport"
        Me.mnuSupport.Size = New System.Drawing.Size(252, 22)
        Me.mnuSupport.Text = "サポート情報(&S)"
        '
        'mpResult
        '
        Me.mpResult.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mErrtext, Me.ToolStripSeparator17, Me.mMakeDelete, Me.ToolStripSeparator18, Me.mResultDelete})
        Me.mpResult.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpResult.Name = "mpResult"
        Me.mpResult.Size = New System.Drawing.Size(65, 20)
        Me.mpResult.Text = "mpResult"
        Me.mpResult.Visible = False
        '
        'mErrtext
        '
        Me.mErrtext.Name = "mErrtext"
        Me.mErrtext.Size = New System.Drawing.Size(146, 22)
        Me.mErrtext.Text = "添付確認"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(143, 6)
        '
        'mMakeDelete
        '
        Me.mMakeDelete.Name = "mMakeDelete"
        Me.mMakeDelete.Size = New System.Drawing.Size(146, 22)
        Me.mMakeDelete.Text = "送信データ取消"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(143, 6)
        '
        'mResultDelete
        '
        Me.mResultDelete.Name = "mResultDelete"
        Me.mResultDelete.Size = New System.Drawing.Size(146, 22)
        Me.mResultDelete.Text = "ゴミ箱へ"
        '
        'mpContact
        '
        Me.mpContact.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mSaveDalete, Me.ToolStripSeparator19, Me.mPrint, Me.ToolStripSeparator27, Me.mContactDelete})
        Me.mpContact.Name = "mpContact"
        Me.mpContact.Size = New System.Drawing.Size(81, 20)
        Me.mpContact.Text = "mpContact"
        Me.mpContact.Visible = False
        '
        'mSaveDalete
        '
        Me.mSaveDalete.Name = "mSaveDalete"
        Me.mSaveDalete.Size = New System.Drawing.Size(126, 22)
        Me.mSaveDalete.Text = "添付確認"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(123, 6)
        '
        'mPrint
        '
        Me.mPrint.Name = "mPrint"
        Me.mPrint.Size = New System.Drawing.Size(126, 22)
        Me.mPrint.Text = "印刷"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(123, 6)
        '
        'mContactDelete
        '
        Me.mContactDelete.Name = "mContactDelete"
        Me.mContactDelete.Size = New System.Drawing.Size(126, 22)
        Me.mContactDelete.Text = "ゴミ箱へ"
        '
        'mpContactPrint
        '
        Me.mpContactPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mSavePrintDalete, Me.ToolStripSeparator25, Me.mContactPrint, Me.ToolStripSeparator26, Me.mContactPrintDelete})
        Me.mpContactPrint.Name = "mpContactPrint"
        Me.mpContactPrint.Size = New System.Drawing.Size(109, 20)
        Me.mpContactPrint.Text = "mpContactPrint"
        Me.mpContactPrint.Visible = False
        '
        'mSavePrintDalete
        '
        Me.mSavePrintDalete.Name = "mSavePrintDalete"
        Me.mSavePrintDalete.Size = New System.Drawing.Size(126, 22)
        Me.mSavePrintDalete.Text = "添付確認"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(123, 6)
        '
        'mContactPrint
        '
        Me.mContactPrint.Name = "mContactPrint"
        Me.mContactPrint.Size = New System.Drawing.Size(126, 22)
        Me.mContactPrint.Text = "印刷"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(123, 6)
        '
        'mContactPrintDelete
        '
        Me.mContactPrintDelete.Name = "mContactPrintDelete"
        Me.mContactPrintDelete.Size = New System.Drawing.Size(126, 22)
        Me.mContactPrintDelete.Text = "ゴミ箱へ"
        '
        'mpExchange
        '
        Me.mpExchange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mExchangeDownLoad, Me.ToolStripSeparator20, Me.mExchangeDelete})
        Me.mpExchange.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpExchange.Name = "mpExchange"
        Me.mpExchange.Size = New System.Drawing.Size(81, 20)
        Me.mpExchange.Text = "mpExchange"
        Me.mpExchange.Visible = False
        '
        'mExchangeDownLoad
        '
        Me.mExchangeDownLoad.Name = "mExchangeDownLoad"
        Me.mExchangeDownLoad.Size = New System.Drawing.Size(153, 22)
        Me.mExchangeDownLoad.Text = "ダウンロードを行う"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(150, 6)
        '
        'mExchangeDelete
        '
        Me.mExchangeDelete.Name = "mExchangeDelete"
        Me.mExchangeDelete.Size = New System.Drawing.Size(153, 22)
        Me.mExchangeDelete.Text = "ゴミ箱へ"
        '
        'mpTrash
        '
        Me.mpTrash.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mReturnToOrigin, Me.ToolStripSeparator21, Me.mDeleteFromTrash})
        Me.mpTrash.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpTrash.Name = "mpTrash"
        Me.mpTrash.Size = New System.Drawing.Size(61, 20)
        Me.mpTrash.Text = "mpTrash"
        Me.mpTrash.Visible = False
        '
        'mReturnToOrigin
        '
        Me.mReturnToOrigin.Name = "mReturnToOrigin"
        Me.mReturnToOrigin.Size = New System.Drawing.Size(147, 22)
        Me.mReturnToOrigin.Text = "元の場所に戻す"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(144, 6)
        '
        'mDeleteFromTrash
        '
        Me.mDeleteFromTrash.Name = "mDeleteFromTrash"
        Me.mDeleteFromTrash.Size = New System.Drawing.Size(147, 22)
        Me.mDeleteFromTrash.Text = "ゴミ箱から削除"
        '
        'mpBefore
        '
        Me.mpBefore.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mErrtext2, Me.ToolStripSeparator22, Me.mBeforeDelete})
        Me.mpBefore.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpBefore.Name = "mpBefore"
        Me.mpBefore.Size = New System.Drawing.Size(66, 20)
        Me.mpBefore.Text = "mpBefore"
        Me.mpBefore.Visible = False
        '
        'mErrtext2
        '
        Me.mErrtext2.Name = "mErrtext2"
        Me.mErrtext2.Size = New System.Drawing.Size(118, 22)
        Me.mErrtext2.Text = "添付確認"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(115, 6)
        '
        'mBeforeDelete
        '
        Me.mBeforeDelete.Name = "mBeforeDelete"
        Me.mBeforeDelete.Size = New System.Drawing.Size(118, 22)
        Me.mBeforeDelete.Text = "ゴミ箱へ"
        '
        'mpSinsa
        '
        Me.mpSinsa.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mpReUnlha, Me.ToolStripSeparator23, Me.mpSinsaDelete})
        Me.mpSinsa.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpSinsa.Name = "mpSinsa"
        Me.mpSinsa.Size = New System.Drawing.Size(60, 20)
        Me.mpSinsa.Text = "mpSinsa"
        Me.mpSinsa.Visible = False
        '
        'mpReUnlha
        '
        Me.mpReUnlha.Name = "mpReUnlha"
        Me.mpReUnlha.Size = New System.Drawing.Size(108, 22)
        Me.mpReUnlha.Text = "再展開"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(105, 6)
        '
        'mpSinsaDelete
        '
        Me.mpSinsaDelete.Name = "mpSinsaDelete"
        Me.mpSinsaDelete.Size = New System.Drawing.Size(108, 22)
        Me.mpSinsaDelete.Text = "ゴミ箱へ"
        '
        'mpProgram
        '
        Me.mpProgram.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mProgramDelete})
        Me.mpProgram.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpProgram.Name = "mpProgram"
        Me.mpProgram.Size = New System.Drawing.Size(74, 20)
        Me.mpProgram.Text = "mpProgram"
        Me.mpProgram.Visible = False
        '
        'mProgramDelete
        '
        Me.mProgramDelete.Name = "mProgramDelete"
        Me.mProgramDelete.Size = New System.Drawing.Size(108, 22)
        Me.mProgramDelete.Text = "ゴミ箱へ"
        '
        'mpDeleteAll
        '
        Me.mpDeleteAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDelete})
        Me.mpDeleteAll.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mpDeleteAll.Name = "mpDeleteAll"
        Me.mpDeleteAll.Size = New System.Drawing.Size(79, 20)
        Me.mpDeleteAll.Text = "mpDeleteAll"
        Me.mpDeleteAll.Visible = False
        '
        'mDelete
        '
        Me.mDelete.Name = "mDelete"
        Me.mDelete.Size = New System.Drawing.Size(147, 22)
        Me.mDelete.Text = "ゴミ箱を空にする"
        '
        'tlbMenu
        '
        Me.tlbMenu.AutoSize = False
        Me.tlbMenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.tlbMenu.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tlbMenu.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlbMenu.ImageList = Me.ImageList2
        Me.tlbMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tlbMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSend, Me.ToolStripSeparator6, Me.btnRecieve, Me.ToolStripSeparator1, Me.btnSendCancel, Me.ToolStripSeparator2, Me.btnSave, Me.ToolStripSeparator3, Me.btnPrint, Me.ToolStripSeparator_P, Me.btnTrash, Me.ToolStripSeparator5, Me.btnHelpOpen, Me.ToolStripSeparator12})
        Me.tlbMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tlbMenu.Location = New System.Drawing.Point(0, 24)
        Me.tlbMenu.Name = "tlbMenu"
        Me.tlbMenu.Size = New System.Drawing.Size(1016, 66)
        Me.tlbMenu.TabIndex = 6
        Me.tlbMenu.Text = "ToolStrip1"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "321_New.ico")
        Me.ImageList2.Images.SetKeyName(1, "323_SendRcv.ico")
        Me.ImageList2.Images.SetKeyName(2, "添付確認.ico")
        Me.ImageList2.Images.SetKeyName(3, "プログラム更新.ico")
        Me.ImageList2.Images.SetKeyName(4, "326_Trash.ico")
        Me.ImageList2.Images.SetKeyName(5, "329_Help.ico")
        Me.ImageList2.Images.SetKeyName(6, "添付無し.ico")
        '
        'btnSend
        '
        Me.btnSend.AutoSize = False
        Me.btnSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSend.Image = CType(resources.GetObject("btnSend.Image"), System.Drawing.Image)
        Me.btnSend.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(100, 55)
        Me.btnSend.Text = "ファイル送信"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSend.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 66)
        '
        'btnRecieve
        '
        Me.btnRecieve.AutoSize = False
        Me.btnRecieve.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRecieve.Image = CType(resources.GetObject("btnRecieve.Image"), System.Drawing.Image)
        Me.btnRecieve.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRecieve.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRecieve.Name = "btnRecieve"
        Me.btnRecieve.Size = New System.Drawing.Size(100, 55)
        Me.btnRecieve.Text = "受信"
        Me.btnRecieve.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnRecieve.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 66)
        '
        'btnSendCancel
        '
        Me.btnSendCancel.AutoSize = False
        Me.btnSendCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSendCancel.Image = CType(resources.GetObject("btnSendCancel.Image"), System.Drawing.Image)
        Me.btnSendCancel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSendCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendCancel.Name = "btnSendCancel"
        Me.btnSendCancel.Size = New System.Drawing.Size(100, 55)
        Me.btnSendCancel.Text = "送信データ取消"
        Me.btnSendCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSendCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSendCancel.ToolTipText = "送信データ取消"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 66)
        '
        'btnSave
        '
        Me.btnSave.AutoSize = False
        Me.btnSave.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 55)
        Me.btnSave.Text = "添付確認"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 66)
        '
        'btnPrint
        '
        Me.btnPrint.AutoSize = False
        Me.btnPrint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 55)
        Me.btnPrint.Text = "印刷"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnPrint.ToolTipText = "印刷"
        '
        'ToolStripSeparator_P
        '
        Me.ToolStripSeparator_P.Name = "ToolStripSeparator_P"
        Me.ToolStripSeparator_P.Size = New System.Drawing.Size(6, 66)
        '
        'btnTrash
        '
        Me.btnTrash.AutoSize = False
        Me.btnTrash.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTrash.Image = CType(resources.GetObject("btnTrash.Image"), System.Drawing.Image)
        Me.btnTrash.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnTrash.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTrash.Name = "btnTrash"
        Me.btnTrash.Size = New System.Drawing.Size(100, 55)
        Me.btnTrash.Text = "ゴミ箱へ"
        Me.btnTrash.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnTrash.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 66)
        '
        'btnHelpOpen
        '
        Me.btnHelpOpen.AutoSize = False
        Me.btnHelpOpen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHelpOpen.Image = CType(resources.GetObject("btnHelpOpen.Image"), System.Drawing.Image)
        Me.btnHelpOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnHelpOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHelpOpen.Name = "btnHelpOpen"
        Me.btnHelpOpen.Size = New System.Drawing.Size(100, 55)
        Me.btnHelpOpen.Text = "マニュアル"
        Me.btnHelpOpen.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnHelpOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 66)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 90)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1016, 480)
        Me.Panel1.TabIndex = 7
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel5)
        Me.SplitContainer1.Size = New System.Drawing.Size(1016, 480)
        Me.SplitContainer1.SplitterDistance = 201
        Me.SplitContainer1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(201, 480)
        Me.Panel2.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.sstInfo)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 23)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(201, 457)
        Me.Panel4.TabIndex = 1
        '
        'sstInfo
        '
        Me.sstInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sstInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.sstInfo.HideSelection = False
        Me.sstInfo.ImageIndex = 0
        Me.sstInfo.ImageList = Me.ImageList1
        Me.sstInfo.Location = New System.Drawing.Point(0, 0)
        Me.sstInfo.Name = "sstInfo"
        Me.sstInfo.SelectedImageIndex = 0
        Me.sstInfo.Size = New System.Drawing.Size(201, 457)
        Me.sstInfo.StateImageList = Me.ImageList1
        Me.sstInfo.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "101_Folder.ico")
        Me.ImageList1.Images.SetKeyName(1, "160_Send.ico")
        Me.ImageList1.Images.SetKeyName(2, "161_Before.ico")
        Me.ImageList1.Images.SetKeyName(3, "162_Regist.ico")
        Me.ImageList1.Images.SetKeyName(4, "163_Rcv.ico")
        Me.ImageList1.Images.SetKeyName(5, "164_Result.ico")
        Me.ImageList1.Images.SetKeyName(6, "165_Contact.ico")
        Me.ImageList1.Images.SetKeyName(7, "166_Download.ico")
        Me.ImageList1.Images.SetKeyName(8, "168_Daityou.jpg")
        Me.ImageList1.Images.SetKeyName(9, "326_Trash.ico")
        Me.ImageList1.Images.SetKeyName(10, "102_Folder.ico")
        Me.ImageList1.Images.SetKeyName(11, "167_Printer.ico")
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmbJigyosyo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(201, 23)
        Me.Panel3.TabIndex = 0
        '
        'cmbJigyosyo
        '
        Me.cmbJigyosyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbJigyosyo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJigyosyo.DropDownWidth = 134
        Me.cmbJigyosyo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbJigyosyo.FormattingEnabled = True
        Me.cmbJigyosyo.Location = New System.Drawing.Point(0, 0)
        Me.cmbJigyosyo.Name = "cmbJigyosyo"
        Me.cmbJigyosyo.Size = New System.Drawing.Size(201, 23)
        Me.cmbJigyosyo.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.SplitContainer2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(811, 480)
        Me.Panel5.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel6)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel7)
        Me.SplitContainer2.Size = New System.Drawing.Size(811, 480)
        Me.SplitContainer2.SplitterDistance = 207
        Me.SplitContainer2.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lsvInfo)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(811, 207)
        Me.Panel6.TabIndex = 0
        '
        'lsvInfo
        '
        Me.lsvInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lsvInfo.FullRowSelect = True
        Me.lsvInfo.HideSelection = False
        Me.lsvInfo.Location = New System.Drawing.Point(0, 0)
        Me.lsvInfo.MultiSelect = False
        Me.lsvInfo.Name = "lsvInfo"
        Me.lsvInfo.Size = New System.Drawing.Size(810, 207)
        Me.lsvInfo.TabIndex = 0
        Me.lsvInfo.UseCompatibleStateImageBehavior = False
        Me.lsvInfo.View = System.Windows.Forms.View.Details
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.TabControl1)
        Me.Panel7.Controls.Add(Me.txt_Guide)
        Me.Panel7.Controls.Add(Me.web_Guide)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(811, 269)
        Me.Panel7.TabIndex = 0
        '
        'txt_Guide
        '
        Me.txt_Guide.BackColor = System.Drawing.SystemColors.Window
        Me.txt_Guide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt_Guide.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Guide.Location = New System.Drawing.Point(0, 0)
        Me.txt_Guide.Multiline = True
        Me.txt_Guide.Name = "txt_Guide"
        Me.txt_Guide.ReadOnly = True
        Me.txt_Guide.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Guide.Size = New System.Drawing.Size(811, 269)
        Me.txt_Guide.TabIndex = 1
        '
        'web_Guide
        '
        Me.web_Guide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web_Guide.Location = New System.Drawing.Point(0, 0)
        Me.web_Guide.MinimumSize = New System.Drawing.Size(20, 20)
        Me.web_Guide.Name = "web_Guide"
        Me.web_Guide.Size = New System.Drawing.Size(811, 269)
        Me.web_Guide.TabIndex = 0
        '
        'StatusBar
        '
        Me.StatusBar.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbStatusBar_Panel1, Me.sbStatusBar_Panel2, Me.sbStatusBar_Panel3, Me.sbStatusBar_Panel4})
        Me.StatusBar.Location = New System.Drawing.Point(0, 570)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(1016, 23)
        Me.StatusBar.TabIndex = 12
        Me.StatusBar.Text = "StatusBar"
        '
        'sbStatusBar_Panel1
        '
        Me.sbStatusBar_Panel1.AutoSize = False
        Me.sbStatusBar_Panel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.sbStatusBar_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.sbStatusBar_Panel1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.sbStatusBar_Panel1.Name = "sbStatusBar_Panel1"
        Me.sbStatusBar_Panel1.Size = New System.Drawing.Size(701, 18)
        Me.sbStatusBar_Panel1.Spring = True
        Me.sbStatusBar_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sbStatusBar_Panel2
        '
        Me.sbStatusBar_Panel2.AutoSize = False
        Me.sbStatusBar_Panel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.sbStatusBar_Panel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.sbStatusBar_Panel2.Name = "sbStatusBar_Panel2"
        Me.sbStatusBar_Panel2.Size = New System.Drawing.Size(180, 18)
        Me.sbStatusBar_Panel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sbStatusBar_Panel3
        '
        Me.sbStatusBar_Panel3.AutoSize = False
        Me.sbStatusBar_Panel3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.sbStatusBar_Panel3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.sbStatusBar_Panel3.Name = "sbStatusBar_Panel3"
        Me.sbStatusBar_Panel3.Size = New System.Drawing.Size(80, 18)
        Me.sbStatusBar_Panel3.Text = "date"
        Me.sbStatusBar_Panel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sbStatusBar_Panel4
        '
        Me.sbStatusBar_Panel4.AutoSize = False
        Me.sbStatusBar_Panel4.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.sbStatusBar_Panel4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.sbStatusBar_Panel4.Name = "sbStatusBar_Panel4"
        Me.sbStatusBar_Panel4.Size = New System.Drawing.Size(40, 18)
        Me.sbStatusBar_Panel4.Text = "time"
        Me.sbStatusBar_Panel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1
        '
        'mpResultContextMenu
        '
        Me.mpResultContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpResultContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mErrtextCont, Me.ToolStripSeparator7, Me.mMakeDeleteCont, Me.ToolStripSeparator8, Me.mResultDeleteCont})
        Me.mpResultContextMenu.Name = "resultContextMenu"
        Me.mpResultContextMenu.Size = New System.Drawing.Size(149, 82)
        '
        'mErrtextCont
        '
        Me.mErrtextCont.Name = "mErrtextCont"
        Me.mErrtextCont.Size = New System.Drawing.Size(148, 22)
        Me.mErrtextCont.Text = "添付確認"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(145, 6)
        '
        'mMakeDeleteCont
        '
        Me.mMakeDeleteCont.Name = "mMakeDeleteCont"
        Me.mMakeDeleteCont.Size = New System.Drawing.Size(148, 22)
        Me.mMakeDeleteCont.Text = "送信データ取消"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(145, 6)
        '
        'mResultDeleteCont
        '
        Me.mResultDeleteCont.Name = "mResultDeleteCont"
        Me.mResultDeleteCont.Size = New System.Drawing.Size(148, 22)
        Me.mResultDeleteCont.Text = "ゴミ箱へ"
        '
        'mpSinsaContextMenu
        '
        Me.mpSinsaContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpSinsaContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mpReUnlhaCont, Me.ToolStripSeparator13, Me.mpSinsaDeleteCont})
        Me.mpSinsaContextMenu.Name = "SinsaContextMenu"
        Me.mpSinsaContextMenu.Size = New System.Drawing.Size(113, 54)
        '
        'mpReUnlhaCont
        '
        Me.mpReUnlhaCont.Name = "mpReUnlhaCont"
        Me.mpReUnlhaCont.Size = New System.Drawing.Size(112, 22)
        Me.mpReUnlhaCont.Text = "再展開"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(109, 6)
        '
        'mpSinsaDeleteCont
        '
        Me.mpSinsaDeleteCont.Name = "mpSinsaDeleteCont"
        Me.mpSinsaDeleteCont.Size = New System.Drawing.Size(112, 22)
        Me.mpSinsaDeleteCont.Text = "ゴミ箱へ"
        '
        'mpContactContextMenu
        '
        Me.mpContactContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpContactContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mSaveDaleteCont, Me.ToolStripSeparator9, Me.mPrintCont, Me.ToolStripSeparator28, Me.mContactDeleteCont})
        Me.mpContactContextMenu.Name = "mpContactContextMenu"
        Me.mpContactContextMenu.Size = New System.Drawing.Size(123, 82)
        '
        'mSaveDaleteCont
        '
        Me.mSaveDaleteCont.Name = "mSaveDaleteCont"
        Me.mSaveDaleteCont.Size = New System.Drawing.Size(122, 22)
        Me.mSaveDaleteCont.Text = "添付確認"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(119, 6)
        '
        'mPrintCont
        '
        Me.mPrintCont.Name = "mPrintCont"
        Me.mPrintCont.Size = New System.Drawing.Size(122, 22)
        Me.mPrintCont.Text = "印刷"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(119, 6)
        '
        'mContactDeleteCont
        '
        Me.mContactDeleteCont.Name = "mContactDeleteCont"
        Me.mContactDeleteCont.Size = New System.Drawing.Size(122, 22)
        Me.mContactDeleteCont.Text = "ゴミ箱へ"
        '
        'mpTrashContextMenu
        '
        Me.mpTrashContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpTrashContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mReturnToOriginCont, Me.ToolStripSeparator11, Me.mDeleteFromTrashCont})
        Me.mpTrashContextMenu.Name = "TrashContextMenu"
        Me.mpTrashContextMenu.Size = New System.Drawing.Size(152, 54)
        '
        'mReturnToOriginCont
        '
        Me.mReturnToOriginCont.Name = "mReturnToOriginCont"
        Me.mReturnToOriginCont.Size = New System.Drawing.Size(151, 22)
        Me.mReturnToOriginCont.Text = "元の場所に戻す"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(148, 6)
        '
        'mDeleteFromTrashCont
        '
        Me.mDeleteFromTrashCont.Name = "mDeleteFromTrashCont"
        Me.mDeleteFromTrashCont.Size = New System.Drawing.Size(151, 22)
        Me.mDeleteFromTrashCont.Text = "ゴミ箱から削除"
        '
        'mpDeleteAllContextMenu
        '
        Me.mpDeleteAllContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpDeleteAllContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDeleteCont})
        Me.mpDeleteAllContextMenu.Name = "DeleteAllContextMenu"
        Me.mpDeleteAllContextMenu.Size = New System.Drawing.Size(152, 26)
        '
        'mDeleteCont
        '
        Me.mDeleteCont.Name = "mDeleteCont"
        Me.mDeleteCont.Size = New System.Drawing.Size(151, 22)
        Me.mDeleteCont.Text = "ゴミ箱を空にする"
        '
        'mpContactPContextMenu
        '
        Me.mpContactPContextMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mpContactPContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mSavePrintDaleteCont, Me.ToolStripSeparator15, Me.mContactPrintCont, Me.ToolStripSeparator24, Me.mContactPDeleteCont})
        Me.mpContactPContextMenu.Name = "mpContactContextMenu"
        Me.mpContactPContextMenu.Size = New System.Drawing.Size(123, 82)
        '
        'mSavePrintDaleteCont
        '
        Me.mSavePrintDaleteCont.Name = "mSavePrintDaleteCont"
        Me.mSavePrintDaleteCont.Size = New System.Drawing.Size(122, 22)
        Me.mSavePrintDaleteCont.Text = "添付確認"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(119, 6)
        '
        'mContactPrintCont
        '
        Me.mContactPrintCont.Name = "mContactPrintCont"
        Me.mContactPrintCont.Size = New System.Drawing.Size(122, 22)
        Me.mContactPrintCont.Text = "印刷"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(119, 6)
        '
        'mContactPDeleteCont
        '
        Me.mContactPDeleteCont.Name = "mContactPDeleteCont"
        Me.mContactPDeleteCont.Size = New System.Drawing.Size(122, 22)
        Me.mContactPDeleteCont.Text = "ゴミ箱へ"
        '
        'rdoAllMonth
        '
        Me.rdoAllMonth.AutoSize = True
        Me.rdoAllMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.rdoAllMonth.Checked = True
        Me.rdoAllMonth.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoAllMonth.Location = New System.Drawing.Point(753, 59)
        Me.rdoAllMonth.Name = "rdoAllMonth"
        Me.rdoAllMonth.Size = New System.Drawing.Size(89, 19)
        Me.rdoAllMonth.TabIndex = 14
        Me.rdoAllMonth.TabStop = True
        Me.rdoAllMonth.Text = "全て表示"
        Me.rdoAllMonth.UseVisualStyleBackColor = False
        '
        'rdoThreeMonth
        '
        Me.rdoThreeMonth.AutoSize = True
        Me.rdoThreeMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.rdoThreeMonth.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoThreeMonth.Location = New System.Drawing.Point(753, 37)
        Me.rdoThreeMonth.Name = "rdoThreeMonth"
        Me.rdoThreeMonth.Size = New System.Drawing.Size(121, 19)
        Me.rdoThreeMonth.TabIndex = 13
        Me.rdoThreeMonth.Text = "３ヶ月分表示"
        Me.rdoThreeMonth.UseVisualStyleBackColor = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'tab_Txt
        '
        Me.tab_Txt.Controls.Add(Me.tab_Web_Txt)
        Me.tab_Txt.Location = New System.Drawing.Point(4, 4)
        Me.tab_Txt.Name = "tab_Txt"
        Me.tab_Txt.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Txt.Size = New System.Drawing.Size(803, 240)
        Me.tab_Txt.TabIndex = 1
        Me.tab_Txt.Text = "取消送信結果"
        Me.tab_Txt.UseVisualStyleBackColor = True
        '
        'tab_Web_Txt
        '
        Me.tab_Web_Txt.BackColor = System.Drawing.SystemColors.Window
        Me.tab_Web_Txt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Web_Txt.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tab_Web_Txt.Location = New System.Drawing.Point(3, 3)
        Me.tab_Web_Txt.Multiline = True
        Me.tab_Web_Txt.Name = "tab_Web_Txt"
        Me.tab_Web_Txt.ReadOnly = True
        Me.tab_Web_Txt.Size = New System.Drawing.Size(797, 234)
        Me.tab_Web_Txt.TabIndex = 0
        '
        'tab_Web
        '
        Me.tab_Web.Controls.Add(Me.tab_Web_Txt2)
        Me.tab_Web.Controls.Add(Me.tab_Web_Browser)
        Me.tab_Web.Location = New System.Drawing.Point(4, 4)
        Me.tab_Web.Name = "tab_Web"
        Me.tab_Web.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Web.Size = New System.Drawing.Size(803, 240)
        Me.tab_Web.TabIndex = 0
        Me.tab_Web.Text = "事前チェック情報"
        Me.tab_Web.UseVisualStyleBackColor = True
        '
        'tab_Web_Browser
        '
        Me.tab_Web_Browser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Web_Browser.Location = New System.Drawing.Point(3, 3)
        Me.tab_Web_Browser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.tab_Web_Browser.Name = "tab_Web_Browser"
        Me.tab_Web_Browser.Size = New System.Drawing.Size(797, 234)
        Me.tab_Web_Browser.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.tab_Web)
        Me.TabControl1.Controls.Add(Me.tab_Txt)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 1
        Me.TabControl1.Size = New System.Drawing.Size(811, 269)
        Me.TabControl1.TabIndex = 2
        '
        'tab_Web_Txt2
        '
        Me.tab_Web_Txt2.BackColor = System.Drawing.SystemColors.Window
        Me.tab_Web_Txt2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Web_Txt2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tab_Web_Txt2.Location = New System.Drawing.Point(3, 3)
        Me.tab_Web_Txt2.Multiline = True
        Me.tab_Web_Txt2.Name = "tab_Web_Txt2"
        Me.tab_Web_Txt2.ReadOnly = True
        Me.tab_Web_Txt2.Size = New System.Drawing.Size(797, 234)
        Me.tab_Web_Txt2.TabIndex = 2
        '
        'FDA01001
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1016, 593)
        Me.Controls.Add(Me.rdoAllMonth)
        Me.Controls.Add(Me.rdoThreeMonth)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tlbMenu)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusBar)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FDA01001"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "伝送通信ソフト"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tlbMenu.ResumeLayout(False)
        Me.tlbMenu.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.mpResultContextMenu.ResumeLayout(False)
        Me.mpSinsaContextMenu.ResumeLayout(False)
        Me.mpContactContextMenu.ResumeLayout(False)
        Me.mpTrashContextMenu.ResumeLayout(False)
        Me.mpDeleteAllContextMenu.ResumeLayout(False)
        Me.mpContactPContextMenu.ResumeLayout(False)
        Me.tab_Txt.ResumeLayout(False)
        Me.tab_Txt.PerformLayout()
        Me.tab_Web.ResumeLayout(False)
        Me.tab_Web.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
