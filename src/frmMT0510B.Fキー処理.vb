' Handles the function keys, arrow keys and main actions of the sale-price entry form: startup
' loading, screen reset, product selection, bulk discounts, bulk row flags, settings, and sending
' sale data to the chosen stores. Key presses arrive through frmMT0510_KeyDown and reach
' CntFP_cntFkey_Down, which dispatches on the key number. Which keys are available is kept in
' mblnFkeyUse and pushed to the key bar by subFkey_Function. The current mode in genmMode drives
' both the colours and the key set. Grid row n of mrsMEISAI is paired with gudtMeisai(n + 1), and
' every routine that touches both keeps that offset.
Option Strict Off
Option Explicit On

Imports GrapeCity.Win.ElTabelle
Imports MT0510B.modMT0510B
Imports MT0510B.modMT0510MF_Get
Imports MT0510B.modGlobal
Imports MT0510B.modMyTool

Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' データベース初期設定
    ''' </summary>

    Private Sub subInitDB()

        '初期処理
        Me.Cursor = Cursors.WaitCursor
        '状況表示：初期処理中・・・
        With CntFP
            ' The message is drawn and the control is refreshed at once, because the master load
            ' below blocks the UI thread until it returns.
            .mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
            .cntsubFP_Disp(E表示)
            .Refresh()
        End With

        'マスターデータ取得
        Dim strErrMsg As String = modMT0510B.fncInitDB()
        ' fncInitDB returns an empty string on success, and any other text is an error to show;
        ' End then stops the whole application, because the form cannot run without its master
        ' data.
        If strErrMsg <> "" Then
            'エラーメッセージ表示
            Me.Cursor = Cursors.Default
            MessageBox.Show(strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If
        ' The store combo is filled before the store code is set below, so the name lookup and the
        ' combo work from the same loaded store table.
        modMT0510MF_Get.subMF_Index_Get_Tenpo(cboTenpo)
        '基本処理


        '担当者初期表示
        CntHP.mcntHP_NAME(E社員) = glngIni担当者.ToString()
        ' The staff check is called with False, so no password is asked at startup; the loop keeps
        ' prompting until the header holds a staff code greater than 0.
        subTANTO_Get(False)
        While CLng(CntHP.mcntHP_NAME(E社員)) <= 0
            subTANTO_Get(False)
        End While
        'システム日付
        CntHP.mcntHP_Disp()

        '画面項目初期表示
        sub画面初期化(False)

        '店舗コードが入っていれば店舗名を表示
        If gintIni処理店舗 <> 99999 Then
            ' If the store setting is any value other than 99999, the store is fixed: its code and
            ' name are shown, both store controls are locked, and focus goes straight to the sale
            ' number.
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            cboTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            txtTOKUBAI.Focus()
        Else
            ' Otherwise the default store is only a starting value; the store fields stay editable
            ' and take focus.
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
            txtTenpo.Focus()
        End If

        '特売名称
        modMT0510MF_Get.subMF_Index_Get_TokNM(txtTenpo.Text, cboTOKUBAI)

        ' Clearing the flag after the screen is built lets the normal exit checks and staff lookup
        ' run from now on.
        mblnChk_Cancel = False
        'デフォルトカーソル
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fキー表示制御
    ''' </summary>

    Private Sub subFkey_Function()
        ' Slots 1 to 24 cover F1 to F12 and their Shift variants; the whole flag array is copied
        ' before the bar is redrawn, so any flag change made before this call shows up at once.
        Dim intI As Integer = 0
        For intI = 1 To 24 'シフトF12
            CntFP.mcntFPintF_FUNC(intI) = mblnFkeyUse(intI)
        Next
        CntFP.cntsubFP_Disp(E初期化)

    End Sub

    ''' <summary>
    ''' 画面初期化
    ''' </summary>
    ''' <param name="blnKeyInit">ヘッダー部クリアー時:True,それ以外:False</param>
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)


        'キーコントロール初期化
        mblnChk_Cancel = True
        ' mblnChk_Cancel stays True for the whole reset, so subTANTO_Get returns at once and does
        ' no lookup while controls are being cleared and refocused.
        subInit_KeyControl(blnKeyInit)
        'フリーモード
        genmMode = 処理Mode.Free
        '処理モードに応じた画面設定
        sub処理区分画面設定(genmMode)
        'Fキー表示制御
        If blnKeyInit = False Then
            ' Only the full reset (blnKeyInit = False) re-enables the entry controls and rebuilds
            ' the key bar and grid; the header-clear path after a settings change only resets the
            ' key controls and the mode.
            With Me
                'コントロール制御
                If (.pnlKey.Enabled = False) Then .pnlKey.Enabled = True
                ' The store fields are unlocked again only when the store setting is 99999, which
                ' keeps a fixed store locked across resets.
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then
                        If (.txtTenpo.Enabled = False) Then .txtTenpo.Enabled = True
                        If (.cboTenpo.Enabled = False) Then .cboTenpo.Enabled = True
                    End If
                End If
                If (.txtTOKUBAI.Enabled = False) Then .txtTOKUBAI.Enabled = True
                If (.cboTOKUBAI.Enabled = False) Then .cboTOKUBAI.Enabled = True
            End With
            '初期設定
            txt値引率.Text = "0.00"
            'Ｆキーコントロール
            'キーコントロール
            mblnFkeyUse(F終了) = True
            ' Free-mode key set: only end, cancel, staff and settings are available until products
            ' are added, which switches the mode through sub処理区分Fkey設定.
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(F取込HT) = False
            mblnFkeyUse(F商品選択) = False
            mblnFkeyUse(6) = False
            mblnFkeyUse(F検索) = False
            mblnFkeyUse(F実行) = False
            mblnFkeyUse(F担当) = True
            mblnFkeyUse(F設定) = True
            mblnFkeyUse(F対象) = False
            mblnFkeyUse(F対外) = False
            mblnFkeyUse(F削消) = False
            mblnFkeyUse(F削除) = False
            subFkey_Function()

            'GRID初期化
            If mrsMEISAI.MaxMRows > 0 Then
                ' Clear empties the cells, and MaxMRows is then set to 0 so the row count matches
                ' the emptied arrays below.
                With mrsMEISAI
                    .Clear()
                    .MaxMRows = 0
                End With
            End If

            ' Both arrays are cleared to 21 elements, and the read count goes back to 0.
            ReDim gudtMeisai(20)
            ReDim gudtEtc(20)
            gintReadMax = 0

        End If
        'キーコントロール初期化解除
        mblnChk_Cancel = False

    End Sub

    ''' <summary>
    ''' Handles keys at form level, before the focused control sees them.
    ''' </summary>
    Private Sub frmMT0510_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            ' Holding Shift switches the bar to the extended labels; frmMT0510_KeyUp switches it
            ' back when Shift is released.
            Case Keys.ShiftKey
                CntFP.cntsubFP_Disp(E拡張)

            Case Keys.F1 To Keys.F24
                ' Maps the key to a number from 1 to 24, so F1 gives 1 and F5 gives 5, and hands
                ' it to the key bar, which raises cntFkey_Down when the key is enabled.
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

            Case Keys.Up
                ' Inside the grid and the store code box, Up is left to the control itself.
                If Me.ActiveControl Is mrsMEISAI Then
                    '1行上矢印←何もしない

                ElseIf Me.ActiveControl Is txtTenpo Then

                Else
                    ' mblnFlgUpKey is True only while focus moves backward, so leave and enter
                    ' handlers can tell an Up move from a forward one.
                    mblnFlgUpKey = True
                    SelectNextControl(Me.ActiveControl, False, True, True, True)
                    mblnFlgUpKey = False
                End If

            Case Keys.Down
                ' Down moves forward in tab order, except inside the grid and on txtSTIME_To,
                ' which is the last header field.
                If Me.ActiveControl Is mrsMEISAI Then
                    '最後の行下矢印←何もしない
                Else
                    If Me.ActiveControl Is txtSTIME_To Then
                        '最後の行下矢印←何もしない
                    Else
                        SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                End If

            Case Keys.PageUp

            Case Keys.PageDown

        End Select

    End Sub

    Private Sub frmMT0510_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.ShiftKey
                '拡張キーOFF
                CntFP.cntsubFP_Disp(E初期化)


        End Select

    End Sub


    ''' <summary>
    ''' Pressing the mouse on keys F終了, F中止, F担当, 6 or F対外 turns off text-box exit checks and the staff
    ''' lookup. Leaving a field to click these keys then does not trigger validation. Releasing the
    ''' mouse turns the checks back on.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
        If e = False Then
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        Else
            If F終了 = intI Or F中止 = intI Or _
                F担当 = intI Or 6 = intI Or F対外 = intI Then
                NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                mblnChk_Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches the key number raised by the key bar; the key bar raises it only for keys whose
    ''' mblnFkeyUse flag is set.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了  'endボタン
                Me.Close()
                Exit Sub
            Case F中止
                ' Cancel runs a full reset and clears the status message before focus goes back to
                ' the first key field.
                sub画面初期化(False)
                With CntFP
                    .mcntFPstrMsg = ""
                    .cntsubFP_Disp(E表示)
                End With
                subSetFocus_KeyControl()

            Case F取込HT
                subReadHTdata()

            Case F商品選択
                ' The selection dialog gets the company, the current store, multi-select and the
                ' same price type (list price or selling price) as this form.
                Dim frmSelect As New frmSYOHN_SELECT.mFrmSYOHN_SELECT
                With frmSelect
                    .CommDB = gobjCommDB
                    .mintInKaisya = gintIni会社
                    .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                    .mblnMultiSelect = True
                    .rbn定価.Checked = rbn定価.Checked
                    .rbn売単価.Checked = rbn売単価.Checked
                    .mbln初期表示 = False
                    .mintSyohnTenpoLock = gintSyohnTenpoLock
                End With
                frmSelect.ShowDialog()
                Me.Refresh()
                ' The grid is changed only if the dialog reports output and at least one product;
                ' the first products added in Free mode switch the form to 新規 and rebuild colours
                ' and keys.
                If frmSelect.mblnOutFlag And frmSelect.mintOutSYOHN_Max > 0 Then
                    If genmMode = 処理Mode.Free Then
                        genmMode = 処理Mode.新規
                        '画面表示の変更
                        sub処理区分画面設定(genmMode)
                        'Fキー表示設定
                        sub処理区分Fkey設定(genmMode)
                    End If
                    ' intCNT is used as a 1-based row count: the last new row is at index intCNT -
                    ' 1, and that row's header gets intCNT as its caption.
                    Dim intCNT As Integer = fncSetMeisaiArrayFromSyohn(frmSelect)
                    '明細部表示
                    sub表示MrsGrid(gintReadMax, intCNT)
                    mrsMEISAI.RowHeaders(intCNT - 1, 0, 0).Caption = intCNT.ToString()
                    mrsMEISAI.Focus()
                    mrsMEISAI.ActiveMRowIndex = intCNT - 1
                    ' After focus is placed on the NEW_DKIN cell of the last row, the NextCell and
                    ' PreviousCell pair routes the move through the grid's own key handling, so
                    ' editing starts on that cell.
                    mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                    mrsMEISAI.KeyAction(MKeyAction.NextCell)
                    mrsMEISAI.KeyAction(MKeyAction.PreviousCell)

                End If
                frmSelect = Nothing

            Case 6
                '新売価設定
                Set値引額()
            Case F実行
                '対外配信実行
                If mblnDoubleAction = True Then Exit Sub
                ' Focus moves to the key bar first, so the field being edited leaves and its leave
                ' handling runs before the execute checks read the screen.
                Me.CntFP.Focus()
                ' mblnDoubleAction is set True inside fnc実行処理_通常 and cleared here, so a second
                ' execute key press during the run exits at the guard above.
                If fnc実行処理(genmMode) = True Then
                    sub画面初期化(False)
                    gblnFlgGuidMsg残す = True
                    subSetFocus_KeyControl()
                End If
                mblnDoubleAction = False


            Case F担当
                mblnChk_Cancel = False
                ' Staff change: the cancel flag is cleared first so the lookup and later checks
                ' are not skipped.
                fnc検索ByMasterGet(-14, Nothing)
                CntFP.cntsubFP_Disp(E初期化)
                subSetFocus_KeyControl()

            Case F設定
                Dim 設定 As New frmMT0510B_設定
                設定.ShowDialog()

                ' Only a Yes result from the settings dialog runs the chain: save the layout, read
                ' the definitions, rebuild the item data, re-apply the controls, then clear the
                ' header with blnKeyInit = True.
                If 設定.DialogResult = DialogResult.Yes Then
                    subSaveMyXML()
                    subXml_画面定義_Read()    'Xmlファイル読込み
                    subXml_to_項目Data()
                    sub画面項目セット処理()
                    sub画面初期化(True)
                End If
                設定.Dispose()
                CntFP.cntsubFP_Disp(E初期化)
                subSetFocus_KeyControl()


            ' F対象 clears the ChkTaisyo box on every row and F対外 sets it; F削消 and F削除 do the same
            ' for chkDelete.
            Case F対象
                Sub全対象()
            Case F対外
                Sub全対象外()
            Case F削消
                Sub全削除取消()
            Case F削除
                Sub全削除()
        End Select
    End Sub

    ''' <summary>
    ''' Overwrites the layout file under the application path, using the system default encoding.
    ''' </summary>
    Private Sub subSaveMyXML()
        '呼出し元Xmlデータ
        Dim XmlFile As String = gstrAPL_PATH & C_FILE_MyXML
        Dim XmlWriter As New IO.StreamWriter(XmlFile, False, System.Text.Encoding.Default)

        Dim XmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

        ' Only item entries 2 to 8 (store, sale number, sale name, date range, time range) are
        ' rebuilt from gudt項目Data; the other fields of mXml画面定義 are written as they already are.
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data(2))

        mXml画面定義.Xml特売番号 = fncMake1Line(gudt項目Data(3))
        mXml画面定義.Xml特売名称 = fncMake1Line(gudt項目Data(4))
        mXml画面定義.Xml適用日付_From = fncMake1Line(gudt項目Data(5))
        mXml画面定義.Xml適用日付_To = fncMake1Line(gudt項目Data(6))
        mXml画面定義.Xml適用時刻_From = fncMake1Line(gudt項目Data(7))
        mXml画面定義.Xml適用時刻_To = fncMake1Line(gudt項目Data(8))

        XmlSerializer.Serialize(XmlWriter, mXml画面定義)
        XmlWriter.Close()

    End Sub

    ''' <summary>
    ''' 処理区分による背景色等設定
    ''' </summary>
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)

        ' Each mode sets the form and key panel colours and the mode label; only 削除 makes the grid
        ' read-only, and Free blanks the label and paints its text in the background colour.
        Select Case enmMode
            Case 処理Mode.新規
                Me.BackColor = gcolB新規
                Me.pnlKey.BackColor = gcolB新規
                Me.lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規
                Me.lbl処理区分.Text = gstr新規処理
                mrsMEISAI.EditType = EditType.Normal
            Case 処理Mode.変更
                Me.BackColor = gcolB変更
                Me.pnlKey.BackColor = gcolB変更
                Me.lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                Me.lbl処理区分.Text = gstr変更処理
                mrsMEISAI.EditType = EditType.Normal
            Case 処理Mode.削除
                Me.BackColor = gcolB削除
                Me.pnlKey.BackColor = gcolB削除
                Me.lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                Me.lbl処理区分.Text = gstr削除処理
                mrsMEISAI.EditType = EditType.ReadOnly
            Case 処理Mode.Free
                Me.BackColor = gcolBフリー
                Me.pnlKey.BackColor = gcolBフリー
                Me.lbl処理区分.Text = ""
                lbl処理区分.ForeColor = gcolBフリー
                Me.lbl処理区分.Text = ""
                mrsMEISAI.EditType = EditType.Normal
        End Select

    End Sub
    ''' <summary>
    ''' Fキーの表示制御
    ''' </summary>
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)

        ' Every key gets reset first, then enabled again according to the mode. Keys F対象 and F対外
        ' appear only when gobjTOKBI.mblnTAISYO_Add is True.
        mblnFkeyUse(F終了) = False

        ' Because no case below sets F終了 back on, the end key stays off in every mode set here;
        ' F中止 and F実行 stay on in all modes.
        mblnFkeyUse(F中止) = True
        mblnFkeyUse(6) = False
        mblnFkeyUse(6) = False
        mblnFkeyUse(F検索) = False
        mblnFkeyUse(F実行) = True
        mblnFkeyUse(F担当) = False
        mblnFkeyUse(F設定) = False
        mblnFkeyUse(F対象) = False
        mblnFkeyUse(F対外) = False
        mblnFkeyUse(F削消) = False
        mblnFkeyUse(F削除) = False

        ' F取込HT and F商品選択 are not in the reset list above, so every case sets them itself; in 削除
        ' only cancel and execute stay on.
        Select Case enmMode

            Case 処理Mode.新規, 処理Mode.Free
                mblnFkeyUse(F取込HT) = True
                mblnFkeyUse(F商品選択) = True
                mblnFkeyUse(6) = True
                If gobjTOKBI.mblnTAISYO_Add = True Then
                    mblnFkeyUse(F対象) = True
                    mblnFkeyUse(F対外) = True
                End If
                mblnFkeyUse(F削消) = True
                mblnFkeyUse(F削除) = True

            Case 処理Mode.変更
                mblnFkeyUse(F取込HT) = False
                mblnFkeyUse(F商品選択) = True
                mblnFkeyUse(6) = True
                If gobjTOKBI.mblnTAISYO_Add = True Then
                    mblnFkeyUse(F対象) = True
                    mblnFkeyUse(F対外) = True
                End If

                mblnFkeyUse(F削消) = True
                mblnFkeyUse(F削除) = True

            Case 処理Mode.削除
                mblnFkeyUse(F取込HT) = False
                mblnFkeyUse(F商品選択) = False
                mblnFkeyUse(6) = False
        End Select

        'ファンクションキー表示設定
        subFkey_Function()

    End Sub

    ''' <summary>
    ''' 担当者取得処理
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        ' mblnERR_On is set True at the start, and only subTANTO_OK clears it, so any path that
        ' does not accept the staff member leaves the error flag set.
        Dim blnFLG As Boolean
        Dim intERR_MSG As Integer = -14
        mblnERR_On = True
        Dim lngTantoCD As Long
        ' While the cancel flag is set, the check is skipped, but the exit label still redraws the
        ' header and clears the flag.
        If mblnChk_Cancel = True Then GoTo 担当者Exit

        lngTantoCD = CLng(CntHP.mcntHP_NAME(E社員))
        '初期表示
        gobjTanto.mintKAISYA = gintIni会社
        gobjTanto.mlngCD = lngTantoCD
        ' The company and code are loaded into gobjTanto before the check, which fills name, level
        ' and password when the staff member exists.
        blnFLG = gobjTanto.fncTANTO_Check()
        If blnFLG = True Then
            If blnCheck = False Then
                '担当者OK
                subTANTO_OK(lngTantoCD)
            Else
                ' With blnCheck True, a stored password of 0 means no password is needed; any
                ' other value opens the password dialog and must match exactly.
                If gobjTanto.mintPassWord = 0 Then
                    '担当者OK
                    subTANTO_OK(lngTantoCD)
                Else
                    gobjPassWord.ShowDialog()
                    'パスワードチェック
                    If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                        '担当者OK
                        subTANTO_OK(lngTantoCD)
                    Else
                        Dim msg As String
                        msg = "パスワードが違います。" & mXml画面定義.XmlTANTO & "入力できません"
                        MessageBox.Show(msg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        mblnERR_On = True
                        fnc検索ByMasterGet(intERR_MSG, Nothing)
                    End If
                End If
            End If
        Else
            ' An unknown code shows the staff label plus "未登録" as the name, and then opens the
            ' lookup with the same -14 argument the password failure uses.
            CntHP.mcntHP_NAME(E名称) = mXml画面定義.XmlTANTO & "未登録"
            mblnERR_On = True
            fnc検索ByMasterGet(intERR_MSG, Nothing)
        End If

担当者Exit:
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' 担当者が確定した時の初期処理
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        ' The code is stored zero-padded to five digits (42 becomes "00042"), and it also becomes
        ' the session's staff code and level.
        CntHP.mcntHP_NAME(E社員) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(E名称) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO

        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    ''' <summary>
    ''' 実行処理
    ''' </summary>
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean

        ' In delete mode nothing runs and True is returned; every other mode goes through the
        ' normal register path.
        fnc実行処理 = True
        If enmMode <> 処理Mode.削除 Then
            '追加・更新処理 
            fnc実行処理 = fnc実行処理_通常(enmMode)
        End If

    End Function

    ''' <summary>
    ''' Returns True only when the sale object's execute call succeeds; every earlier check exits
    ''' with the default False.
    ''' </summary>
    Private Function fnc実行処理_通常(ByVal enmMode As 処理Mode) As Boolean
        fnc実行処理_通常 = False

        Dim frm As frmMT0510B_配信
        Dim intTENPO() As Integer
        Dim intTENPO_CNT As Integer
        Dim strMsg As String = ""

        ' The guard is set before any check, and the caller clears it after this returns,
        ' whichever path is taken.
        mblnDoubleAction = True
        '明細の存在チェック
        If mrsMEISAI.MaxMRows <= 1 Then
            With CntFP
                .mcntFPstrMsg = "登録データがありません。"
                .cntsubFP_Disp(E表示)
            End With
            Exit Function
        End If
        'ヘッダ項目のチェックＮＧの場合は、実行終了
        If fncCheck_HeddaKeyValue() = False Then
            Exit Function
        End If

        '重複チェック
        If 0 <= fncCheck_RedundantJan(-1) Then
            '再アクティブ
            Exit Function
        End If




        '配信先選択フォーム呼び出し
        With CntFP
            .mcntFPstrMsg = "配信する" & mXml画面定義.XmlTENPO & "を選択して下さい。"
            .cntsubFP_Disp(E表示)
        End With

        frm = New frmMT0510B_配信
        With frm
            .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
            .mdtbInTenpo = gdtbTENPO
        End With

        frm.ShowDialog()

        ' Any result other than Yes from the store dialog ends the run with False and clears the
        ' status message.
        If frm.DialogResult <> DialogResult.Yes Then
            '配信する「店舗」を１つも選択しなかったとき戻る
            frm = Nothing
            With CntFP
                .mcntFPstrMsg = ""
                .cntsubFP_Disp(E表示)
            End With
            Exit Function
        End If
        '配信する「店舗」選択数
        intTENPO_CNT = frm.mlstSelTenpo.Count
        '配信する「店舗」番号をコピー
        intTENPO = frm.mlstSelTenpo.ToArray
        frm = Nothing
        With CntFP
            .mcntFPstrMsg = "配信" & mXml画面定義.XmlTENPO & "の特売データ作成中・・・"
            .cntsubFP_Disp(E表示)
        End With
        ' The form is repainted so the progress message shows before the long update starts.
        Refresh()


        '特売ヘッダデータ設定
        subSet_HeddaData()

        '明細データを処理クラスにコピー
        ReDim gobjTOKBI.mudtM(gudtMeisai.Length)
        ' Arrays are reference types, so after this assignment gobjTOKBI.mudtM and gudtMeisai name
        ' the same array.
        gobjTOKBI.mudtM = gudtMeisai
        ' The detail count is the grid row count minus one; five grid rows give 4.
        gobjTOKBI.mintM_udt_Max = mrsMEISAI.MaxMRows - 1
        gobjTOKBI.mintTNMTNO = gintIni端末
        gobjTOKBI.mstrPGMID = gstrPGMID
        gobjTOKBI.mintKaisya = gintIni会社
        gobjTOKBI.mintCd = fncCheck_CInt(txtTOKUBAI.Text)
        gobjTOKBI.mlngTANTO = glngIni担当者
        gobjTOKBI.mstrNM = txtTOKUBAI_NM.Text.TrimEnd()

        '更新処理実行
        '引数:配信先店コード
        fnc実行処理_通常 = gobjTOKBI.Fnc特売実行処理_Go(intTENPO)

        ' On success the message names the sale number and how many stores were chosen; on failure
        ' a dialog is shown and the status line is cleared.
        If fnc実行処理_通常 = True Then
            strMsg = "特売番号 : " & txtTOKUBAI.Text & " を  配信" & mXml画面定義.XmlTENPO & "数 : " & intTENPO_CNT.ToString() & "件に登録しました。"
            CntFP.mcntFPstrMsg = strMsg
            CntFP.cntsubFP_Disp(E表示)
        Else

            strMsg = "特売番号 : " & txtTOKUBAI.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            With CntFP
                .mcntFPstrMsg = ""
                .cntsubFP_Disp(E表示)
            End With
        End If

    End Function

    ''' <summary>
    ''' Builds one comma-separated layout line: the name, four numbers padded to 4 digits, focus
    ''' padded to 5 digits, strNewSet right-aligned to 8 characters, then the two memos; for example
    ''' level 1 is written as "0001".
    ''' </summary>
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        Dim strWk As String

        '項目データ
        strWk = udt項目Data.strName
        strWk &= "," & Format(udt項目Data.intLevel, "0000")
        strWk &= "," & Format(udt項目Data.intInit, "0000")
        strWk &= "," & Format(udt項目Data.intIndex, "0000")
        strWk &= "," & Format(udt項目Data.intTabStop, "0000")
        strWk &= "," & Format(udt項目Data.intFocus, "00000")
        strWk &= "," & udt項目Data.strNewSet.PadLeft(8)
        strWk &= "," & udt項目Data.strMemo1
        strWk &= "," & udt項目Data.strMemo2

        fncMake1Line = strWk

    End Function

    ''' <summary>
    ''' Sets the new selling price of every data row to the chosen base price minus the rounded
    ''' discount, after a Yes/No confirmation.
    ''' </summary>
    Private Sub Set値引額()
        Dim decWK As Decimal
        Dim decPrice As Decimal
        Dim dec値引額 As Decimal
        Dim intBUMON As Integer
        Dim strMSG設定 As String = ""
        Dim strMSG単価 As String
        Dim strMSG率 As String
        ' The confirmation shows the rate in full-width characters; the value used in the
        ' calculation is read again from txt値引率 below.
        strMSG単価 = CStr(IIf(rbn定価.Checked, "[ 定価 ] の ", "[ 売単価 ] の "))
        strMSG率 = StrConv(txt値引率.Text, VbStrConv.Wide, 0)

        '明細の存在チェック
        If mrsMEISAI.MaxMRows <= 1 Then
            With CntFP
                .mcntFPstrMsg = "登録データがありません。"
                .cntsubFP_Disp(E表示)
            End With
            Exit Sub
        End If

        strMSG設定 = "全ての新売価を " & strMSG単価 & strMSG率 & " %引  に設定します。" & vbCrLf & _
                     "                    よろしいですか ？"

        If MessageBox.Show(strMSG設定, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If

        ' Rows 0 to MaxMRows - 2 are processed, so the grid's last row is skipped.
        For ii As Integer = 0 To mrsMEISAI.MaxMRows - 2
            '値引率をかけて四捨五入対応
            If rbn定価.Checked = True Then
                decPrice = CDec(mrsMEISAI(ii, "TEIKA").Value)
            Else
                decPrice = CDec(mrsMEISAI(ii, "UKIN").Value)
            End If
            ' A rate text that is empty or not numeric counts as 0, as in txt値引率_Validated.
            dec値引額 = decPrice * CDec(Val(txt値引率.Text)) / 100
            ' The discount is rounded to 0 decimals using the method in gint値引端数処理; for example a
            ' base of 1000 at rate 10.00 gives 100 off and a new price of 900.
            With gobj共通4Out5In
                .mdecInData = dec値引額
                .mintInType = gint値引端数処理
                .mintInKETA = 0
                .sub4Out5In()
            End With
            decWK = decPrice - gobj共通4Out5In.mdecOutData

            ' When the list price is chosen and list prices are stored without tax, the result is
            ' converted to a tax-included amount using the row's department and gint端数処理.
            If rbn定価.Checked And gbln定価_税抜 Then
                intBUMON = CInt(mrsMEISAI(ii, "BUMON").Value)
                decWK = fncGet税込額(decWK, gint端数処理, intBUMON)
            End If

            ' The array element is written first, then copied into the grid, so grid row ii and
            ' gudtMeisai(ii + 1) hold the same value.
            gudtMeisai(ii + 1).decUKIN = decWK
            mrsMEISAI(ii, "NEW_UKIN").Value = gudtMeisai(ii + 1).decUKIN
        Next
        If mrsMEISAI.MaxMRows > 0 Then
            ' Puts the grid's active row on its last row after the update.
            mrsMEISAI.ActiveMRowIndex = mrsMEISAI.MaxMRows - 1
        End If

    End Sub

    ''' <summary>
    ''' Returns True without doing any work.
    ''' </summary>
    Private Function fnc実行処理_削除() As Boolean
        fnc実行処理_削除 = True
    End Function

    Private Sub Sub全対象()
        Dim intRowCnt As Integer
        ' These four bulk routines cover rows 0 to MaxMRows - 1, including the last row, so
        ' gudtMeisai needs at least MaxMRows + 1 elements.
        For intRowCnt = 0 To mrsMEISAI.MaxMRows - 1
            mrsMEISAI(intRowCnt, "ChkTaisyo").Value = False
            gudtMeisai(intRowCnt + 1).intTAISYO = 0
        Next
    End Sub

    Private Sub Sub全対象外()
        Dim intRowCnt As Integer
        For intRowCnt = 0 To mrsMEISAI.MaxMRows - 1
            mrsMEISAI(intRowCnt, "ChkTaisyo").Value = True
            gudtMeisai(intRowCnt + 1).intTAISYO = 1
        Next
    End Sub

    Private Sub Sub全削除取消()
        Dim intRowCnt As Integer
        For intRowCnt = 0 To mrsMEISAI.MaxMRows - 1
            mrsMEISAI(intRowCnt, "chkDelete").Value = False
            gudtMeisai(intRowCnt + 1).intchkDelete = 0
        Next

    End Sub

    Private Sub Sub全削除()
        Dim intRowCnt As Integer
        For intRowCnt = 0 To mrsMEISAI.MaxMRows - 1
            mrsMEISAI(intRowCnt, "chkDelete").Value = True
            gudtMeisai(intRowCnt + 1).intchkDelete = 1
        Next

    End Sub

    ''' <summary>
    ''' Reads the handheld layout file and returns the total record width as the sum of its ten
    ''' field widths, or -1 when neither file exists, -2 when it cannot be read, and -3 when any
    ''' width is not numeric.
    ''' </summary>
    Private Function fncReadHandyIni() As Integer

        Dim strFileName As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim XmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(HandyIni))
        Dim intCHK_BYTES As Integer = 0
        '-->INIパスチェック
        strFileName = My.Application.Info.DirectoryPath & "\INI\Handy_B.xml"
        ' Handy_B.xml is tried first; Handy.xml is used only when Handy_B.xml is missing.
        If My.Computer.FileSystem.FileExists(strFileName) = False Then
            strFileName = My.Application.Info.DirectoryPath & "\INI\Handy.xml"
            If My.Computer.FileSystem.FileExists(strFileName) = False Then
                Return -1
            End If
        End If
        '<--INIパスチェック
        Dim XmlReader As New System.IO.StreamReader(strFileName, enc)
        ' The reader is closed on both the success path and the error path; on a read error
        ' gudtMyIni is not assigned.
        Try
            '逆シリアル化してオブジェクトに読み込む
            gudtMyIni = CType(XmlSerializer.Deserialize(XmlReader), HandyIni)
            XmlReader.Close()
        Catch ex As Exception
            XmlReader.Close()
            Return -2
        End Try
        '-->INI情報解析
        If Not IsNumeric(gudtMyIni.Xml桁数_区分) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_店番) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_号機) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_汎用) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_JAN) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_数量) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_日付) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_時刻) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_担当) Then
            Return -3
        End If
        If Not IsNumeric(gudtMyIni.Xml桁数_仕入先) Then
            Return -3
        End If
        ' All ten widths are added in turn; for example widths of 2 and 13 add 15 to the total.
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_区分)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_店番)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_号機)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_汎用)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_JAN)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_数量)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_日付)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_時刻)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_担当)
        intCHK_BYTES += CInt(gudtMyIni.Xml桁数_仕入先)
        Return intCHK_BYTES
        '<--INI情報解析
    End Function

End Class
