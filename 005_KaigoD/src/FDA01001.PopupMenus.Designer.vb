Partial Class FDA01001
    Inherits System.Windows.Forms.Form

    Friend WithEvents mpSinsaContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mpReUnlhaCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mpSinsaDeleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpContactContextMenu As System.Windows.Forms.ContextMenuStrip   '相談依頼連携ごみ箱コンテキスト
    Friend WithEvents mSaveDaleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactDeleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpTrashContextMenu As System.Windows.Forms.ContextMenuStrip   '連携データごみ箱コンテキスト
    Friend WithEvents mReturnToOriginCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mDeleteFromTrashCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpDeleteAllContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mDeleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpContactPContextMenu As System.Windows.Forms.ContextMenuStrip '計画相談依頼連携ごみ箱コンテキスト
    Friend WithEvents mSavePrintDaleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactPrintCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactPDeleteCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rdoAllMonth As System.Windows.Forms.RadioButton
    Friend WithEvents rdoThreeMonth As System.Windows.Forms.RadioButton
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuManualDownLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManualOpen4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuQAOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNotificationOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnHelpOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mpResult As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mErrtext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator                           'U39 2012/06/13 請求連携情報管理転記 Add
    Friend WithEvents mMakeDelete As System.Windows.Forms.ToolStripMenuItem                                     'U38  2012/06/13 認定連携ごみ箱機能実装 Add
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator                           'U38  2012/06/13 認定連携ごみ箱機能実装 Add
    Friend WithEvents mResultDelete As System.Windows.Forms.ToolStripMenuItem                                   'U38  2012/06/13 認定連携ごみ箱機能実装 Add
    Friend WithEvents mpContact As System.Windows.Forms.ToolStripMenuItem                                       'U44  2012/06/26 相談依頼書連携機能実装 Add
    Friend WithEvents mSaveDalete As System.Windows.Forms.ToolStripMenuItem                                     'U44  2012/06/26 相談依頼書連携機能実装 Add
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator                           'U44  2012/06/26 相談依頼書連携機能実装 Add
    Friend WithEvents mContactDelete As System.Windows.Forms.ToolStripMenuItem                                  'U44  2012/06/26 相談依頼書連携機能実装 Add
    Friend WithEvents mpContactPrint As System.Windows.Forms.ToolStripMenuItem '計画相談依頼連携の連携内容確認用メニュー
    Friend WithEvents mSavePrintDalete As System.Windows.Forms.ToolStripMenuItem '計画相談依頼連携の連携内容確認用メニュー
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator '計画相談依頼連携の連携内容確認用メニュー
    Friend WithEvents mContactPrint As System.Windows.Forms.ToolStripMenuItem   '計画相談依頼連携の連携内容確認用メニュー

End Class
