Option Explicit On

''' <summary>
''' 共通処理・関数・Function定義
''' </summary>
Public Module modGlobal

    ''' <summary>
    ''' Must be assigned before fncStartMain runs: it supplies the settings read there and the
    ''' mcnnMate connection that fncStartMain opens and that fncGetTable later uses.
    ''' </summary>
    Public gobjCommDB As clsCommDB.mclsCommDB

    '--ヘッダー・ファンクションパネル
    Public Const E初期化 As Integer = 1
    Public Const E拡張 As Integer = 2
    Public Const E表示 As Integer = 5
    Public Const E社員 As Integer = 8
    Public Const E名称 As Integer = 9

    '--初期設定ファイル
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintIni処理店舗 As Integer          '99999 : 店舗固定なし
    Public gintIni端末 As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniSuperPassWord As Integer
    Public gintLimit As Integer                 '値引限度（売価の下限 %）
    Public gint値引端数処理 As Integer          '0:切捨て 1:四捨五入 2:切上げ
    Public gint端数処理 As Integer
    Public gbln定価_税抜 As Boolean
    ''' <summary>
    ''' Held as a percentage; fncGet税込額 divides it by 100, so 10 means 10%.
    ''' </summary>
    Public gdec消費税率 As Decimal
    Public gintSyohnTenpoLock As Integer

    Public gstrName As String                   '会社名
    Public gstrPGMID As String = "MT0510B"
    Public gstrAPL_PATH As String
    Public gstrVER As String

    '--メッセージ
    Public gstrMsg店舗未登録 As String = "店舗 未登録"
    Public gstrMsg部門未登録 As String = "部門 未登録"
    Public gstrMsg部門扱い As String = "部門扱い"
    Public gstrMsg商品未登録 As String = "商品 未登録"
    Public gstrMsg担当者未登録 As String = "担当者 未登録"

    '--処理区分
    Public gstr新規処理 As String = "新規"
    Public gstr変更処理 As String = "変更"
    Public gstr削除処理 As String = "削除"
    Public gcolBフリー As Color = Color.FromArgb(224, 224, 224)
    Public gcolB新規 As Color = Color.FromArgb(192, 255, 192)
    Public gcolF新規 As Color = Color.DarkGreen
    Public gcolB変更 As Color = Color.FromArgb(192, 192, 255)
    Public gcolF変更 As Color = Color.Navy
    Public gcolB削除 As Color = Color.FromArgb(255, 192, 192)
    Public gcolF削除 As Color = Color.DarkRed
    Public gcolB印字 As Color = Color.FromArgb(255, 255, 192)
    Public gcolF印字 As Color = Color.Black
    Public gcolF取込HT As Color = Color.Black

    '--共通オブジェクト
    Public gobjTanto As New clsTANTO
    Public gobjBumon As New clsBUMON
    Public gobjTokNM As New clsTOKNM
    Public gobj共通4Out5In As New cls共通4Out5In
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    ''' <summary>
    ''' Created once in fncStartMain and reused for every password prompt; frmPassWord resets its
    ''' own result on each show.
    ''' </summary>
    Public gobjPassWord As frmPassWord
    Public gFrmMs_Get As frmMs_Get
    ''' <summary>
    ''' Created in fncStartMain; subShowCalendar uses it without a check, so the calendar is only
    ''' usable after that call.
    ''' </summary>
    Public mFrmMCalender As frmMCalender

    ''' <summary>
    ''' 共通開始処理：初期設定を読込み、DB に接続する
    ''' </summary>
    Public Function fncStartMain() As Boolean
        ' All settings are copied into the globals before the connection is tried, so they are
        ' filled in even when this function returns False.
        gstrAPL_PATH = My.Application.Info.DirectoryPath
        With gobjCommDB.Xml初期設定
            ' Numeric settings go through fncCheck_CInt, so a missing or non-numeric value becomes
            ' 0 instead of raising an error, and "1,000" becomes 1000.
            gintIni会社 = fncCheck_CInt(.Xml会社)
            gstrName = .Xml会社名
            gintIni店舗 = fncCheck_CInt(.Xml店舗)
            gintIni処理店舗 = fncCheck_CInt(.Xml処理店舗)
            gintIni端末 = fncCheck_CInt(.Xml端末)
            glngIni担当者 = fncCheck_CLng(.Xml担当者)
            gintIni担当Level = fncCheck_CInt(.Xml担当Level)
            gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast
            gintIniSuperPassWord = fncCheck_CInt(.XmlSuperPassWord)
            gintLimit = fncCheck_CInt(.Xml値引限度)
            gint値引端数処理 = fncCheck_CInt(.Xml値引端数処理)
            gint端数処理 = fncCheck_CInt(.Xml端数処理)
            ' Only the exact text "1" gives True; "0", an empty value or "true" all give False.
            gbln定価_税抜 = (.Xml定価税抜 = "1")
            ' Val reads the leading number, so "8.5" gives 8.5, "10%" gives 10 and an empty value
            ' gives 0.
            gdec消費税率 = CDec(Val(.Xml消費税率))
            gintSyohnTenpoLock = fncCheck_CInt(.Xml商品店舗Lock)
            ' Writes into gobjTOKBI from modMT0510B, which is created when that module
            ' initialises, before this assignment runs.
            gobjTOKBI.mblnTAISYO_Add = (.Xml特売対象外追加 = "1")
        End With

        ' These objects are built after the settings are read, so the product object receives the
        ' same gobjCommDB.
        gobjSYOHN = New clsSYOHN.mclsSYOHN(gobjCommDB)
        gobjPassWord = New frmPassWord
        gFrmMs_Get = New frmMs_Get
        mFrmMCalender = New frmMCalender

        Try
            ' The connection is opened only when it is Closed; any other state is left as it is.
            If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then gobjCommDB.mcnnMate.Open()
        Catch ex As Exception
            ' An open failure is reported here and turned into False; the caller decides whether
            ' to stop.
            MessageBox.Show("データベースに接続できません。" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        Return True
    End Function

End Module
