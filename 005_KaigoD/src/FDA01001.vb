' Declares the controls and per-instance state of a Windows Forms form, as one part of a partial
' class marked designer-generated. WithEvents lets methods of the class bind to these controls
' through Handles clauses. The controls include context-menu items, send and cancel toolbar
' buttons, an auto-receive timer, guide browser and text boxes, and a two-page tab control.
' Private fields keep path arrays, a print thread with its error code and message buffer, a
' detail-search form reference and flags, while constants fix an auto-receive caption and display
' bounds. With Option Strict Off, late binding and implicit narrowing conversions compile in this
' file.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mContactPrintDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpExchange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mExchangeDownLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mExchangeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpTrash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mReturnToOrigin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mDeleteFromTrash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpBefore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mErrtext2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mBeforeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpSinsa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpReUnlha As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mpSinsaDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mpProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mProgramDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSend As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSendCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents mpDeleteAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mDelete As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, and only while Enabled, so a handler on
    ''' it can touch the form's controls directly.
    ''' </summary>
    Friend WithEvents TimerAutoRcv As System.Windows.Forms.Timer
    Friend WithEvents mnuManualOpen5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mPrintCont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuConnectTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents web_Guide As System.Windows.Forms.WebBrowser
    Friend WithEvents txt_Guide As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tab_Web As System.Windows.Forms.TabPage
    Friend WithEvents tab_Web_Browser As System.Windows.Forms.WebBrowser
    Friend WithEvents tab_Txt As System.Windows.Forms.TabPage
    ''' <summary>
    ''' tab_Web_Txt and tab_Web_Txt2 use the bare TextBox name, which resolves to
    ''' System.Windows.Forms.TextBox only through a project-level import, because this file imports
    ''' only System.Threading and System.IO.Compression.
    ''' </summary>
    Friend WithEvents tab_Web_Txt As TextBox
    Friend WithEvents tab_Web_Txt2 As TextBox

    '----- 未送信データのみを表示する、をクリックしてたかを保持 2015/08/27追加
    Private strLastSelect As String

    '２回目以降のマニュアル起動時のポジション　2018/11/19追加
    Private iPos As Integer

    '都道府県・伝送データのパス情報配列 2013/10/31追加


    Private Ls_Tbl_OrignalPath() As String   '無加工の格納パス
    ''' <summary>
    ''' Both path arrays are declared without bounds and stay Nothing until assigned or ReDim'd, so
    ''' reading Length or an element before then throws NullReferenceException.
    ''' </summary>
    Private Ls_Tbl_EmlPath() As String   '無加工の格納パス

    '承認されてノードの編集を行っているかを一時的に判断する変数 2010/07/27
    Private Ls_Edit_Node As String

    Private Ll_FreeFile As Integer

    Private bCloseFlg As Boolean 'True:ログオフ、メニューを終了へ押された場合

    Private intPrtRet As Integer '//印刷ダイアログの処理結果
    ''' <summary>
    ''' Dim at class level makes PrintThread Private. Code run on this thread is off the UI thread,
    ''' so it must marshal back with Invoke before touching controls.
    ''' </summary>
    Dim PrintThread As Thread
    Private iPrtErrCode As Integer
    ''' <summary>
    ''' Holds no buffer until a New StringBuilder is assigned, so Append before that fails.
    ''' </summary>
    Private sPrtErrMessage As System.Text.StringBuilder       'アプリ内エラーハンドリング用 2016/03/14

    '印刷関連 2016/05/16 --> (モデルも含む)
    Private sXcpFile As String
    Private strPrintName As String
    Private lngPrintMode As Integer

    '詳細検索画面 2018/11/02(モデル) 
    Private FDS09901 As FDS09901
    ''' <summary>
    ''' Boolean fields start False, so the form begins with this flag cleared.
    ''' </summary>
    Private bDetailDisp As Boolean

    Private Const intBtnSum As Integer = 10

    '-- 自動受信画面 2020/06/02
    ' -- 遠隔保守コード修正 20210129
    Private Const strAutoRecieving As String = "自動受信中..."

    ' -- 設定ファイル、モニター画面ランチャー   10.0.0.22220927X 20220927
	Private Const DISP_TOP As Integer = 0
	''' <summary>
	''' DISP_TOP, DISP_WIDTH, DISP_HEIGHT and DISP_LEFT are Const. Their values 0, 1200, 700 and 0
	''' are inlined where used, so changing one needs a rebuild of every user.
	''' </summary>
	Private Const DISP_WIDTH As Integer = 1200 '1300・1208は表示範囲が壊れてしまう為、1200を使用
	Private Const DISP_HEIGHT As Integer = 700
	Private Const DISP_LEFT As Integer = 0


End Class
