' Handles the detail grid of a special-sale slip on this form, working through shared global
' buffers. gobjTOKBI reads a slip, and sub表示_1伝票 copies its lines into gudtMeisai and looks up
' product and department data into gudtEtc, both indexed from 1. fncSetMeisaiArrayFromSyohn
' appends the products picked in the product search after the existing rows, and the duplicate-JAN
' checks scan the grid mrsMEISAI directly. The header's dates and times move between the text
' boxes and gudtMeisai through fncGetDsp_TOKUBAI and subSet_HeddaData. fnc検索ByMasterGet opens the
' shared master-lookup dialog with a search range that depends on the master number.
Imports System.Windows.Forms
Imports System.Data.OracleClient
Imports Microsoft.VisualBasic

Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '    構造体定義
    '----------*----------*----------*----------*----------*----------*----------*----------*
#Region "構造体定義"

    ''' <summary>
    ''' Holds handheld-terminal settings, all kept as strings: the printer, port, baud rate and
    ''' modem, and one field width for each item of a scanned record.
    ''' </summary>
    Public Structure HandyIni
        Dim XmlMyPrinter As String
        Dim XmlPort As String
        Dim XmlBaudRate As String
        Dim XmlModem As String

        Dim Xml桁数_区分 As String
        Dim Xml桁数_店番 As String
        Dim Xml桁数_号機 As String
        Dim Xml桁数_汎用 As String
        Dim Xml桁数_JAN As String
        Dim Xml桁数_数量 As String
        Dim Xml桁数_日付 As String
        Dim Xml桁数_時刻 As String
        Dim Xml桁数_担当 As String
        Dim Xml桁数_仕入先 As String
    End Structure
    ''' <summary>
    ''' Holds screen-definition text. XmlSYOHN, XmlTENPO and XmlBUMON, read here through mXml画面定義,
    ''' are inserted as item labels in messages and dialog conditions.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim XmlTitle As String
        Dim XmlMyPrinter As String
        Dim Xml店舗 As String
        Dim Xml特売番号 As String
        Dim Xml特売名称 As String
        Dim Xml適用日付_From As String
        Dim Xml適用日付_To As String
        Dim Xml適用時刻_From As String
        Dim Xml適用時刻_To As String
        Dim XmlTENPO As String
        Dim XmlBUMON As String
        Dim XmlSIIRE As String
        Dim XmlSYOHN As String
        Dim XmlTANTO As String
    End Structure

#End Region

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '    変数定義
    '----------*----------*----------*----------*----------*----------*----------*----------*
#Region "メンバー変数定義"
#End Region

#Region "プロパティー"
#End Region

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：同一Jan存在チェック
    ' 引数：intCheckMRow
    ' 戻値：重複している行（なしの時 -1）
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Function fncCheck_RedundantJan(ByVal intCheckMRow As Integer) As Integer
        Dim ii As Integer
        Dim i As Integer
        Dim k As Integer
        Dim lngJAN As Long
        Dim j1 As Integer
        Dim strMsg As String = ""

        ' k starts as the row being checked, so a non-negative argument limits the outer loop to
        ' that one row.
        k = intCheckMRow

        '追加行のときは、すべての行をチェック
        If (intCheckMRow < 0) Then
            i = 0
            k = mrsMEISAI.MaxMRows - 1
        Else
            i = intCheckMRow
        End If

        For ii = i To k

            ' Each checked row is compared with every other grid row, not only with later rows, so
            ' the first match in grid order wins.
            lngJAN = CLng(mrsMEISAI(ii, "JAN").Value)

            For j1 = 0 To mrsMEISAI.MaxMRows - 1
                If ii <> j1 Then
                    If lngJAN = CLng(mrsMEISAI(j1, "JAN").Value) Then
                        ' Row numbers are shown 1-based. For example, checking row index 1 when
                        ' index 3 has the same JAN shows "2行目と 4行目" and returns 3.
                        strMsg = String.Format("{0}行目と {1}行目の" & mXml画面定義.XmlSYOHN & "コードが同じです", ii + 1, j1 + 1)
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return j1
                    End If
                End If
            Next
        Next
        Return -1
    End Function

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：ヘッダーデータを構造体にセット
    ' 引数：なし
    ' 戻値：なし
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Sub subSet_HeddaData()
        Dim ii As Integer
        Dim i1 As Integer

        ' Grid row ii maps to array index ii+1, because index 0 of gudtMeisai is not used as a
        ' detail line.
        ii = 0 : i1 = 0

        'ヘッダー情報を構造体にセット
        For ii = 0 To mrsMEISAI.MaxMRows - 1
            i1 = ii + 1

            With gudtMeisai(i1)
                .intSTRDATE = fncCheck_CInt(txtSDate_From.Text)
                .intENDDATE = fncCheck_CInt(txtSDate_To.Text)
                ' Times are stored as the entered value times 100. fncGetDsp_TOKUBAI divides by
                ' 100 for display, so 930 is stored as 93000 and shown again as 09:30.
                .intSTRTIME = fncCheck_CInt(txtSTIME_From.Text) * 100
                .intENDTIME = fncCheck_CInt(txtSTIME_To.Text) * 100
            End With
        Next
    End Sub

    Private Sub mrsMEISAI_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mrsMEISAI.MouseDown
        ' Keeps the X coordinate of the latest mouse press on the grid in mintMouseX.
        mintMouseX = e.X
    End Sub

    Private Function fncGet_1伝票(ByRef intReadMax As Integer) As Boolean
        Dim blnRet As Boolean = False
        Dim blnConnect As Boolean = False

        ' The company, store and special-sale code set here are the key that FncData_Get reads
        ' with.
        With gobjTOKBI
            .mintKaisya = gintIni会社
            .mintTenpo = fncCheck_CInt(txtTenpo.Text)
            .mintCd = fncCheck_CInt(txtTOKUBAI.Text)
        End With

        blnRet = gobjTOKBI.FncData_Get(blnConnect)

        ' The number of detail lines read is passed back through the ByRef argument, whatever the
        ' result of the read.
        intReadMax = gobjTOKBI.mintM_Raed_Max

        Return blnRet
    End Function

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：該当レシート伝票を表示
    ' 引数：なし
    ' 戻値：なし
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Sub sub表示_1伝票()
        Dim blnRet As Boolean
        Dim ii As Integer
        Dim strMsg As String = ""

        gintReadMax = gobjTOKBI.mintM_Raed_Max

        ' Both arrays get 20 spare slots beyond the lines read. CopyTo below fails if mudtM holds
        ' more elements than gudtMeisai.
        ReDim gudtMeisai(0 To gintReadMax + 20)
        ReDim gudtEtc(0 To gintReadMax + 20)

        gobjTOKBI.mudtM.CopyTo(gudtMeisai, 0)

        ' Element 0 of each master buffer is reused for every line, as both the lookup key and the
        ' result.
        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        For ii = 1 To gintReadMax

            gobjSYOHN.mudtSYOHN(0).mintKAISYA = gobjTOKBI.mintKaisya
            gobjSYOHN.mudtSYOHN(0).mintTENPO = gobjTOKBI.mintTenpo
            gobjSYOHN.mudtSYOHN(0).mlngCD = gobjTOKBI.mudtM(ii).lngJAN

            blnRet = gobjSYOHN.fnc商品_get()


            ' A product counts only if it was found and its deletion date is 0. Otherwise only the
            ' line's name is set, to the not-registered message.
            If (blnRet = True) And (gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0) Then

                ' When the product's tax code is 9, the code of the product's department replaces
                ' it. If the department is not found, the product's own code stays.
                If (gobjSYOHN.mudtSYOHN(0).mintURITAX = 9) Then

                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON

                    blnRet = gobjBumon.fnc部門_get()

                    '20110715 商品マスタ内に商品をしていし、部門マスタ内に部門を設定しないとデータが取れなかった改善依頼107
                    If (blnRet = True) Then
                        gobjSYOHN.mudtSYOHN(0).mintURITAX = gobjBumon.mudtBUMON(0).mintURITAX
                    Else
                        strMsg = gstrMsg部門未登録
                    End If
                End If
                ' gudtEtc is filled at the same index as the slip line, 1 to gintReadMax, so it
                ' stays aligned with gudtMeisai.
                With gudtEtc(ii)
                    .intBumon = gobjSYOHN.mudtSYOHN(0).mintBUMON
                    .strJAN_NM = gobjSYOHN.mudtSYOHN(0).mstrNM
                    .intTax = gobjSYOHN.mudtSYOHN(0).mintURITAX       '別に取り込み 
                    .decDKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKIN  '別に取り込み 改善依頼　NO71
                    .decUKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKIN '別に取り込み  改善依頼　NO71
                    .decDKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKINS  '別に取り込み 改善依頼　NO71
                    .decUKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKINS '別に取り込み  改善依頼　NO71
                    .decTEIKA_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecTEIKA '別に取り込み 
                End With
            Else
                gudtEtc(ii).strJAN_NM = gstrMsg商品未登録
                strMsg = gstrMsg商品未登録
            End If
        Next

        ' Once a slip is shown, the store and special-sale keys are locked, so the detail lines
        ' can't be paired with a different header.
        txtTenpo.Enabled = False
        cboTenpo.Enabled = False
        txtTOKUBAI.Enabled = False
        cboTOKUBAI.Enabled = False


        sub表示MrsGrid(gobjTOKBI.mintM_Raed_Max, 1)

        'ファンクションキーの設定
        sub処理区分Fkey設定(genmMode)

        mrsMEISAI.Focus()
        ' Moving down and then back up leaves the cursor on its starting cell while still going
        ' through a cell change.
        mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.DownCell)
        mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.UpCell)

    End Sub

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：商品検索パラメータでセットした戻り値を明細の末尾へ設定
    ' 引数：frmSYOHN_SELECT.mFrmSYOHN_SELECT
    ' 戻値：Integer    ：現在のMrsGridの行数
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Function fncSetMeisaiArrayFromSyohn(ByVal objSyohn As frmSYOHN_SELECT.mFrmSYOHN_SELECT) As Integer
        Dim intMaxMrows As Integer
        Dim intNewMaxMrows As Integer
        Dim ii As Integer

        intMaxMrows = mrsMEISAI.MaxMRows

        Dim strMsg As String = ""
        Dim lstRedunJanLst As New List(Of Long)

        ' For example, with 5 grid rows and 3 picked products, gintReadMax becomes 7 and both
        ' arrays are resized to 0..27 with their contents kept.
        gintReadMax = intMaxMrows + objSyohn.mintOutSYOHN_Max - 1   '-1は現行MaxMrows-1行目を除く分
        ReDim Preserve gudtMeisai(0 To gintReadMax + 20)
        ReDim Preserve gudtEtc(0 To gintReadMax + 20)

        ' The first appended item goes to index intMaxMrows, straight after the rows already in
        ' use under the row+1 mapping.
        intNewMaxMrows = intMaxMrows - 1
        For ii = 0 To objSyohn.mintOutSYOHN_Max - 1
            ' Products whose JAN is already in the grid are not appended. They are collected only
            ' so that one of them can be named in the message.
            If (fncCheck_SameJan(objSyohn.mudtOutSYOHN(ii).lngCD) = True) Then   'IFに星付か要チェックか
                lstRedunJanLst.Add(objSyohn.mudtOutSYOHN(ii).lngCD)
            Else
                intNewMaxMrows = intNewMaxMrows + 1
                With gudtEtc(intNewMaxMrows)
                    .strJAN_NM = objSyohn.mudtOutSYOHN(ii).strSYOHNNM
                    .intBumon = objSyohn.mudtOutSYOHN(ii).intBUMON
                    .intTax = objSyohn.mudtOutSYOHN(ii).intTAX
                    .decDKINS_SYOHN = objSyohn.mudtOutSYOHN(ii).decDKINS
                    .decUKINS_SYOHN = objSyohn.mudtOutSYOHN(ii).decUKINS
                    .decTEIKA_SYOHN = objSyohn.mudtOutSYOHN(ii).decTEIKA
                End With

                With gudtMeisai(intNewMaxMrows)
                    .lngJAN = objSyohn.mudtOutSYOHN(ii).lngCD
                    '通常時。切替後に売価金額に単価をセット
                    .decDKIN = gudtEtc(intNewMaxMrows).decDKINS_SYOHN
                    .decUKIN = 0
                    .intMIX = objSyohn.mudtOutSYOHN(ii).intMIX
                    .intchkDelete = 0
                End With

            End If
        Next


        '重複Jan処理確認メッセージのメッセージを設定
        If lstRedunJanLst.Count > 0 Then
            ' Each skipped duplicate lowers the count. In the example above, one duplicate leaves
            ' gintReadMax at 6, with only indexes 5 and 6 filled.
            gintReadMax = gintReadMax - lstRedunJanLst.Count

            strMsg = "既に入力されている" & mXml画面定義.XmlSYOHN & "がありました。 " & lstRedunJanLst(0).ToString & "  等。" & vbCrLf & "これらは追加登録されません。"
        End If

        If (strMsg <> "") Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Returns the grid's row count read on entry, before anything is appended.
        Return intMaxMrows
    End Function

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：商品選択画面より該当レコードを取得し、取得した値をセットする
    ' 引数：なし()
    ' 戻値：なし
    '      
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, Optional ByVal lblNM As Control = Nothing) As Long

        ' Returns -1 unless the dialog reports a selection.
        fnc検索ByMasterGet = -1

        With gFrmMs_Get
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0
            ' A negative master number opens the same master as its positive value. The sign only
            ' chooses the handling after the dialog, and only -14 is handled differently.
            If (intMaster < 0) Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社

            'ｷｬﾝｾﾙ検索時論理反転防止
            mblnChk_Cancel = True

            Select Case .mintInMaster

                '店舗
                Case 3
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                    '部門
                Case 5
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlBUMON & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                    '仕入先
                Case 8
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "仕入先:"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999

                    '特売
                Case 20, 28
                    ' Both special-sale masters limit the search to the one store code typed on
                    ' the form, by using it as both the lower and upper bound.
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & "コード :"
                    .mlngInCond1_From = fncCheck_CLng(txtTenpo.Text)
                    .mlngInCond1_To = fncCheck_CLng(txtTenpo.Text)
            End Select

            ' The dialog is made taller only when a search condition is shown.
            If (.mblnInCond1_Flag = True) Then
                .Height = 500
                If (.mblnInCond2_Flag = True) Then
                    .Height = 525
                End If
            End If

        End With

        gFrmMs_Get.ShowDialog()

        With gFrmMs_Get
            If (.mblnOutFlag = True) Then

                Select Case intMaster
                    '担当
                    Case -14
                        CntHP.mcntHP_NAME(E社員) = .mlngOutCD.ToString
                        ' For staff, the code goes into the header's staff code slot and the value is
                        ' checked through subTANTO_Get. Every other master just moves focus to the
                        ' next control.
                        mblnChk_Cancel = False   '直接入力CHECKへ
                        subTANTO_Get(True)         '+に見に行くためtrue

                    Case Else
                        mblnChk_Cancel = True   '直接入力CHECKへ
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                End Select

                ' The selected code is returned, and its name is trimmed into the optional label,
                ' only when the dialog reports a selection.
                fnc検索ByMasterGet = .mlngOutCD
                If (Not lblNM Is Nothing) Then
                    lblNM.Text = .mstrOutNM.TrimEnd
                End If
            End If

        End With
        '20140804 add
        mblnChk_Cancel = False

    End Function
    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：特売名よりデータを取得し、取得した値をコントロールにセットする
    ' 引数：
    ' 戻値：
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Function fncGetDsp_TOKUBAI() As Boolean
        Dim blnRet As Boolean = False

        ' The one-element buffer carries the lookup key of company, store and special-sale code.
        ReDim gobjTokNM.mudtTOKNM(0)
        With gobjTokNM
            .mudtTOKNM(0).mintKAISYA = gintIni会社 '会社コード
            .mudtTOKNM(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtTOKNM(0).mintCD = fncCheck_CInt(txtTOKUBAI.Text)

        End With

        blnRet = gobjTokNM.fnc特売名_get()

        If blnRet Then
            With gobjTokNM
                txtTOKUBAI_NM.Text = .mudtTOKNM(0).mstrNM
                ' The stored eight-digit date is shown with slashes between its parts, and times
                ' are divided by 100 before being shown as HH:MM.
                txtSDate_From.Text = Format(.mudtTOKNM(0).mintSTRDATE, "0000/00/00")
                txtSDate_To.Text = Format(.mudtTOKNM(0).mintENDDATE, "0000/00/00")
                txtSTIME_From.Text = Format(.mudtTOKNM(0).mintSTRTIME \ 100, "00:00")
                txtSTIME_To.Text = Format(.mudtTOKNM(0).mintENDTIME \ 100, "00:00")
            End With
        Else
            With Me
                txtTOKUBAI_NM.Text = ""
                '20110610 他画面より自動採番時セット
                '自動採番時かつ日付Fromが設定されていない時本日の日付をセット
                If (1 = fncCheck_CInt(gudt項目Data(KeyCtrl.適用日付_From).strNewSet)) Then
                    txtSDate_From.Text = Format(Today(), "yyyy/MM/dd")
                    txtSDate_To.Text = Format(Today(), "yyyy/MM/dd")
                End If
                '20140804 '0000を付け加えた挿入方をやめ、外部変数の後ろに空白を付け加えた挿入方に変更
                txtSTIME_From.Text = gudt項目Data(KeyCtrl.適用時刻_From).strNewSet.Trim
                txtSTIME_To.Text = gudt項目Data(KeyCtrl.適用時刻_To).strNewSet.Trim
            End With
        End If

        Return blnRet
    End Function

    '----------*----------*----------*----------*----------*----------*----------*----------*
    '  機能：明細に同一Janが存在するかチェック
    ' 引数：lngJan
    ' 戻値：Boolean    ：True 存在する
    '----------*----------*----------*----------*----------*----------*----------*----------*
    Private Function fncCheck_SameJan(ByVal lngJan As Long) As Boolean
        Dim ii As Integer

        ' Scans every grid row and stops at the first equal JAN, so one match is enough to return
        ' True.
        For ii = 0 To mrsMEISAI.MaxMRows - 1
            If lngJan = CLng(mrsMEISAI(ii, "JAN").Value) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
