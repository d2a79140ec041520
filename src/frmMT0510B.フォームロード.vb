' Handles the form's startup and shutdown. Constructors may pass in a shared database object
' through gobjCommDB. Load creates that object if none was passed, records the connection state,
' runs the common start routine, reads the screen definitions and settings, and prepares the
' header, function-key and grid panels. Shown initializes the screen and database and adjusts grid
' headers from flags. FormClosed writes staff, level and CSV path back to the settings, runs
' common shutdown, and closes the connection only if it was closed at load.
Option Strict Off
Option Explicit On

Imports MT0510B.modMT0510B

Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

#Region " 定数定義 "

#End Region

#Region " 変数定義 "
    Dim mblnFkeyUse(24) As Boolean                      'Fkeyボタン1～24の使用可 : True, 不可 : False

    Dim mctrlKey(8) As Windows.Forms.Control            'Key項目設定

    Dim mblnDoubleAction As Boolean = False

#End Region

    '初期設定ファイルのRead用クラス

    Public Sub New()

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        gstrVER = "Ver " & Me.ProductVersion

    End Sub

    Public Sub New(ByVal strArg As String)

        MyClass.New()
        '引数を使う場合は、    strArg に格納してある

    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        MyClass.New()
        gobjCommDB = objCommDB
    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        MyClass.New()
        gobjCommDB = objCommDB
    End Sub

    ''' <summary>
    ''' Fills in a default name for each master the screen definition left as Nothing. Only names
    ''' that were actually set rebuild the "未登録" messages, so a defaulted name leaves its message as
    ''' it was. The supplier name never builds a message.
    ''' </summary>
    Private Sub subCheckMasterName()

        If mXml画面定義.XmlTENPO Is Nothing Then
            mXml画面定義.XmlTENPO = "店舗"
        Else
            gstrMsg店舗未登録 = mXml画面定義.XmlTENPO & " 未登録"
        End If
        If mXml画面定義.XmlBUMON Is Nothing Then
            mXml画面定義.XmlBUMON = "部門"
        Else
            gstrMsg部門未登録 = mXml画面定義.XmlBUMON & " 未登録"
            gstrMsg部門扱い = mXml画面定義.XmlBUMON & "扱い"
        End If
        If mXml画面定義.XmlSIIRE Is Nothing Then
            mXml画面定義.XmlSIIRE = "仕入先"
        End If
        If mXml画面定義.XmlSYOHN Is Nothing Then
            mXml画面定義.XmlSYOHN = "商品"
        Else
            gstrMsg商品未登録 = mXml画面定義.XmlSYOHN & " 未登録"
        End If
        If mXml画面定義.XmlTANTO Is Nothing Then
            mXml画面定義.XmlTANTO = "担当者"
        Else
            gstrMsg担当者未登録 = mXml画面定義.XmlTANTO & " 未登録"
        End If
    End Sub

#Region " フォームロード処理 "
    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMT0510_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If gobjCommDB Is Nothing Then
            gobjCommDB = New clsCommDB.mclsCommDB
        End If

        ' Captured before the start routine runs, so FormClosed closes the connection only when it
        ' was closed at this point.
        mIniCnnState = gobjCommDB.mcnnMate.State

        genmMode = 処理Mode.Free

        '共通処理・関数・Function定義 開始処理
        If Not fncStartMain() Then
            End
        End If

        ' Must run before subCheckMasterName, which fills defaults into the values read here.
        subXml_画面定義_Read()
        subCheckMasterName()

        'ヘッダコントロールの初期化
        Call subInit_HeadPanel()

        subInit_FuncPanel(mblnFkeyUse)      'Fkeyガイドの初期処理

        subSet_MrsPropaty()             'MultiRow のプロパティーを制御

        Dim intRes As Integer
        ' A negative result means Handy_B.xml is missing or invalid; startup only warns and
        ' carries on.
        intRes = fncReadHandyIni()
        If (intRes < 0) Then
            Dim strMsg As String = "設定ファイル Handy_B.xmlが無いか、又は 設定内容が不正です。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    Private Sub frmMT0510_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Call sub画面初期化(True)
        Call subFkey_Function()
        Me.CntHP.mcntHP_Disp()
        Me.Refresh()
        subInitDB()

        If gobjTOKBI.mblnTAISYO_Add = False Then
            Me.mrsMEISAI.ColumnHeaders(8, 0).Caption = ""
            Me.mrsMEISAI.Refresh()
        End If

        If gbln定価_税抜 Then
            Me.mrsMEISAI.ColumnHeaders(4, 0).Value = "定価(税抜)"
            ' Appended with &=, so every Shown event adds the note again.
            Me.lblTaxName.Text &= " （定価は税抜）"
            Me.mrsMEISAI.Refresh()
        End If
    End Sub

    Private Sub frmMT0510_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Written before psb共通終了 runs. The level is formatted with no decimals, for example 3
        ' becomes "3".
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString()
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()
        If mIniCnnState = ConnectionState.Closed Then
            gobjCommDB.mcnnMate.Close()
        End If
    End Sub

#End Region

End Class
