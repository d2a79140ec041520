' Declares the designer half of a Windows Forms screen: a header panel and a function-key panel,
' text boxes and combo boxes for key entry, a multi-row detail sheet, and a group with a rate text
' box and two radio buttons. Every control is a WithEvents field, so any event handler in the
' class can bind to it with a Handles clause. Constants give each function-key action a key
' number. Fields hold screen-wide state: the loaded XML screen definition, the INI connection
' state, cancel, error and up-key flags, and the mouse and column positions used with the detail
' sheet. Dispose releases the component container before the base form.
Option Explicit On

Imports System.Data.OracleClient
Imports System.Runtime.InteropServices.Marshal
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.InputMan
Imports NnsTextBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control instance to one moves its
    ''' Handles-clause handlers to the new instance automatically.
    ''' </summary>
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents lblSTIME As System.Windows.Forms.Label
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents txtSDate_From As NnsTextBox.NnsTextBox
    Friend WithEvents txtSTIME_From As NnsTextBox.NnsTextBox
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents txtSTIME_To As NnsTextBox.NnsTextBox
    Friend WithEvents txtSDate_To As NnsTextBox.NnsTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTOKUBAI As NnsTextBox.NnsTextBox
    Friend WithEvents lbl特売CD As System.Windows.Forms.Label
    Friend WithEvents txtTOKUBAI_NM As NnsTextBox.NnsTextBox
    Friend WithEvents cboTOKUBAI As System.Windows.Forms.ComboBox
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt値引率 As NnsTextBox.NnsTextBox
    Friend WithEvents rbn売単価 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn定価 As System.Windows.Forms.RadioButton
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lblTaxName As System.Windows.Forms.Label

    '=========================================================
    'クラス変数定義
    '=========================================================
#Region "クラス変数定義"
    ''INIファイル（未定）
    Public gudtMyIni As HandyIni

    ''XMLファイル
    Private Const C_FILE_MyXML As String = "\INI\MT0510_特売入力.xml"

    ''--FUNCTIONキー項目
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' Key numbers are not contiguous, and a number with no constant here has no named action in
    ''' this class.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const F取込HT As Integer = 5
    Private Const F新規 As Integer = 6
    Private Const F商品選択 As Integer = 7
    Private Const F対象 As Integer = 9
    Private Const F対外 As Integer = 10
    Private Const F印刷 As Integer = 6
    Private Const F検索 As Integer = 11
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17
    Private Const F削消 As Integer = 21
    Private Const F削除 As Integer = 22

    ''--FUNCTIONキー制御用変数

    ''--実行キー使用中フラグ
    Private mblnChk_Cancel As Boolean

    ''--キー入力制御変数
    Private mblnERR_On As Boolean           'エラーOFFフラグ

    ''--アップキー制御用変数
    Private mblnFlgUpKey As Boolean

    ''--汎用キー入力制御配列

    ''--XMLファイル用変数
    Private mXml画面定義 As XmlData

    ''--更新処理２重起動処理用フラグ

    ''--INIファイルDB接続情報保持用変数
    Private mIniCnnState As ConnectionState

    ''--キーが存在する場合Flag
    Private mblnNextMRow As Boolean

    ''--マウスポインタ位置保持変数(MR用）
    Private mintMouseX As Integer

    ''--JANCDのポジション情報
    Private mintPosX1_mrsJAN As Integer     ' MR用

    Private mintPosX2_mrsJAN As Integer     ' MR用

#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True, meaning Dispose was called
        ' explicitly. During finalization the managed objects may already be collected. The field
        ' is Nothing when the designer created no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so that the base form still releases its own handle and resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
