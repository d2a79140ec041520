' Handles the header (store, sale number and name, date and time range) and the product detail
' grid of frmMT0510B. Header fields are reached through mctrlKey indexes 2 to 8, get their start
' values and focus from the per-field settings in gudt項目Data, and show guidance text on focus.
' Store and sale are picked by lookup, double-click or combo, and each change reruns
' fncGetDsp_TOKUBAI. Grid row n in mrsMEISAI mirrors gudtMeisai(n + 1), and the last grid row is a
' "*" placeholder that becomes real once a valid code is entered. The flags mblnChk_Cancel and
' mblnNextMRow carry state between handlers: the first silences prompts during programmatic
' changes, and the second passes a pending column jump from price validation to the next edit.
Imports clsSYOHN
Imports frmSYOHN_SELECT

Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

    'ユーザー定義ファンクションキー
    'ファンクションキー使用(True:使用可)

    '画面毎項目設定(XML)

#Region "ファンクションキー"

    ''' <summary>
    ''' Checks that every required header field is filled and that the store exists, and returns
    ''' False after a warning and a focus move. Only the first empty field in index order is
    ''' reported.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue() As Boolean
        Dim I As Integer
        Dim strMsg As String = ""

        '店番号・特売番号・特売名称・適日開始・終日開始・適時開始・終時開始が入力されていれば、次へ
        '入力された時点で対象レコードがあるかどうか確認
        For I = 2 To 8
            If mctrlKey(I).Text = "" Then
                Select Case I
                    Case 2
                        strMsg = mXml画面定義.XmlTENPO & "番号の入力がありません"
                    Case 3
                        strMsg = "特売番号の入力がありません"
                    Case 4
                        strMsg = "特売名称の入力がありません"
                    Case 5
                        strMsg = "適用日付 開始の入力がありません"
                    Case 6
                        strMsg = "適用日付 終了の入力がありません"
                    Case 7
                        strMsg = "適用時刻 開始の入力がありません"
                    Case 8
                        strMsg = "適用時刻 終了の入力がありません"
                End Select
                Exit For
            End If
        Next
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mctrlKey(I).Focus()
            Return False
        End If

        If fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) = "未登録" Then
            strMsg = mXml画面定義.XmlTENPO & "番号の登録がありません"
            I = KeyCtrl.店舗
        End If
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            mctrlKey(I).Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Fills header fields whose setting has intInit above zero, or every field when bln初期化 is
    ''' True. mblnChk_Cancel stays raised while the texts change, so that validation handlers in
    ''' this file skip their prompts.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        Dim I As Integer
        '項目の設定
        For I = 2 To 8
            If (0 < gudt項目Data(I).intInit) Or (bln初期化) Then
                mblnChk_Cancel = True
                Select Case I
                    Case 2          '店番号
                        ' A processing-store value other than 99999 takes priority. Otherwise the
                        ' default store is used, and its name is looked up at the same time.
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(I).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(I).Text = gintIni店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                        End If
                    Case 5, 6       '適日
                        ' A blank setting is normalised to "0". A "0" setting displays as
                        ' 0000/00/00, and any other value shows today's date rather than the
                        ' setting itself.
                        If Trim(gudt項目Data(I).strNewSet) = "" Then
                            gudt項目Data(I).strNewSet = "0"
                        End If
                        If Trim(gudt項目Data(I).strNewSet) = "0" Then
                            mctrlKey(I).Text = Format(CInt(gudt項目Data(I).strNewSet.Trim), "0000/00/00")
                        Else
                            mctrlKey(I).Text = Format(Today, "yyyy/MM/dd")
                        End If
                    Case 7, 8       '適時
                        mctrlKey(I).Text = gudt項目Data(I).strNewSet.Trim
                    Case Else
                        mctrlKey(I).Text = gudt項目Data(I).strNewSet
                End Select
            End If
        Next
        ' The flag is cleared only after every field has been assigned, so events raised by the
        ' text changes all see it set.
        mblnChk_Cancel = False

    End Sub

    ''' <summary>
    ''' Focus changes here run with mblnChk_Cancel set, so validation of the field being left does
    ''' not prompt. The flag is cleared on both exit paths.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        Dim I As Integer

        mblnChk_Cancel = True
        For I = 2 To 8
            ' Focus goes to the first header field flagged in the settings. If none is flagged, it
            ' goes to the sale number.
            If (0 < gudt項目Data(I).intFocus) Then
                mctrlKey(I).Focus()
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next

        mctrlKey(KeyCtrl.特売番号).Focus()
        mblnChk_Cancel = False
    End Sub
    ''' <summary>
    ''' 時間チェック(hh:mm形式)
    ''' </summary>
    Private Function fcCheckHHMM(ByVal strValue As String) As String
        ' Accepts "hh:mm" or "hhmm" and returns a normalised "hh:mm", or an empty string when the
        ' value does not have four digits after colons are removed or is out of range. For
        ' example, "9:30" becomes "930" and is rejected for length, "0930" returns "09:30", and
        ' "2460" is rejected because the hour is 24. Any four characters that get here must be
        ' numeric, or CInt throws.
        Dim wstrTime As String
        Dim intHH As Integer
        Dim intMM As Integer

        wstrTime = strValue.Replace(":", "")
        fcCheckHHMM = ""
        If wstrTime.Length = 4 Then
            intHH = CInt(wstrTime) \ 100
            intMM = CInt(wstrTime) Mod 100
            If intHH < 24 And intMM < 60 Then
                fcCheckHHMM = Format(intHH, "00") & ":" & Format(intMM, "00")
            End If
        End If
    End Function

#End Region

#Region "Ctrl&FP"

    ''' <summary>
    ''' Shows the per-field guidance message for whichever header box receives focus. Each handled
    ''' control's Tag must hold its index into gudt項目Data.
    ''' </summary>
    Private Sub HeddaControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                            Handles txtSDate_From.GotFocus, txtSDate_To.GotFocus,
                                    txtSTIME_From.GotFocus, txtSTIME_To.GotFocus,
                                    txtTenpo.GotFocus,
                                    txtTOKUBAI.GotFocus, txtTOKUBAI_NM.GotFocus
        Dim I As Integer

        ' This is a one-shot skip: when the flag is set, the guidance now on screen is kept for
        ' this focus change only, and the flag is cleared.
        If gblnFlgGuidMsg残す Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If
        I = CInt(CType(sender, Control).Tag)

        'ガイダンス表示
        CntFP.mcntFPstrMsg = gudt項目Data(I).strMemo1
        CntFP.cntsubFP_Disp(E表示)
    End Sub

#End Region

#Region "値引率"

    Private Sub txt値引率_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt値引率.Enter
        CntFP.mcntFPstrMsg = "値引率を設定して下さい。一括値引操作で適用されます。"
        CntFP.cntsubFP_Disp(E表示)
    End Sub
    Private Sub txt値引率_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt値引率.MouseClick
        txt値引率.SelectAll()
    End Sub

    ''' <summary>
    ''' Warns when the bulk discount rate exceeds 100 minus gintLimit. For example, a limit of 30
    ''' allows 70, so entering 75 prompts. Val turns non-numeric text into 0, so such text never
    ''' prompts.
    ''' </summary>
    Private Sub txt値引率_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt値引率.Validated
        Dim decText As Decimal
        Dim wint最大値引率 As Integer
        Dim objResult As DialogResult
        Dim strMsg As String = ""

        decText = CDec(Val(txt値引率.Text))
        wint最大値引率 = 100 - gintLimit
        ' No prompt appears while mblnChk_Cancel is set, so programmatic updates never trigger
        ' this dialog.
        If (decText > wint最大値引率) And (Not mblnChk_Cancel) Then
            strMsg = "値引限度率（" & Strings.StrConv(wint最大値引率.ToString, VbStrConv.Wide) & "％） 以上です。" & vbCrLf _
                  & "        よろしいですか？"
            ' No is the default button. Any answer other than Yes puts the active control back on
            ' the rate box, but the entered value is kept.
            objResult = MessageBox.Show(strMsg, "確認",
                              MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If objResult <> DialogResult.Yes Then
                Me.ActiveControl = txt値引率
            End If
        End If
    End Sub

    Private Sub txt値引率_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt値引率.Validating
    End Sub

    Private Sub rbn_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbn売単価.Enter, rbn定価.Enter
        CntFP.mcntFPstrMsg = "値引計算の対象を選択して下さい。一括値引操作で適用されます。"
        CntFP.cntsubFP_Disp(E表示)
    End Sub

    Private Sub rbn_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbn定価.KeyDown, rbn売単価.KeyDown
        ' Enter moves on in tab order, wrapping at the end, just as Tab would from a radio button.
        If e.KeyCode = Keys.Enter Then SelectNextControl(Me.ActiveControl, True, True, True, True)
    End Sub
#End Region

#Region "ヘッダー―：店、特売"

    ''' <summary>
    ''' Home opens the store lookup. A result of -1 or less means nothing was picked, and the name
    ''' label is then rebuilt from whatever code was typed. Either way, the sale data is reloaded
    ''' for the current store text.
    ''' </summary>
    Private Sub txtTenpo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        Dim intControlIndex As Integer
        Dim lngCD As Long

        If e.KeyCode = Keys.Home Then
            intControlIndex = 3
            lngCD = fnc検索ByMasterGet(intControlIndex, lblTenpoNM)
            If -1 < lngCD Then
                txtTenpo.Text = lngCD.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
            fncGetDsp_TOKUBAI()
            subMF_Index_Get_TokNM(txtTenpo.Text, cboTOKUBAI)
        End If
        lblTenpoNM.Refresh()
    End Sub
    ''' <summary>
    ''' Runs from both the store box and its caption label, but only while the store box is enabled.
    ''' A successful pick moves on to the sale number, while a cancel keeps focus on the store.
    ''' </summary>
    Private Sub txtTenpo_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        Dim intControlIndex As Integer
        Dim lngCD As Long

        intControlIndex = 3
        If txtTenpo.Enabled Then
            lngCD = fnc検索ByMasterGet(intControlIndex, lblTenpoNM)
            If -1 < lngCD Then
                txtTenpo.Text = lngCD.ToString
                txtTOKUBAI.Focus()
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
                txtTenpo.Focus()
            End If
            lblTenpoNM.Refresh()
            fncGetDsp_TOKUBAI()
            subMF_Index_Get_TokNM(txtTenpo.Text, cboTOKUBAI)
        End If
    End Sub

    ''' <summary>
    ''' The sale lookup writes the name into txtTOKUBAI_NM and the code into txtTOKUBAI only on a
    ''' pick. fncGetDsp_TOKUBAI still runs when nothing is picked.
    ''' </summary>
    Private Sub txtTOKUBAI_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTOKUBAI.DoubleClick, lbl特売CD.Click
        Dim intControlIndex As Integer
        Dim lngCD As Long

        intControlIndex = 20
        lngCD = fnc検索ByMasterGet(intControlIndex, txtTOKUBAI_NM)
        If -1 < lngCD Then
            txtTOKUBAI.Text = lngCD.ToString
        End If
        fncGetDsp_TOKUBAI()
    End Sub

    '**開く（下向き）
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        ' The list is widened by the name label's width while open. The matching subtraction on
        ' close must stay in step, or the combo grows on each open.
        cboTenpo.Width += lblTenpoNM.Width
    End Sub

    '**閉じたとき
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        cboTenpo.Width -= lblTenpoNM.Width
        txtTOKUBAI.Focus()
    End Sub

    '**選択時
    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' SelectedIndex is used directly as a row index into gdtbTENPO, so the combo items must be
        ' in the same order as the table rows.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("CD").ToString
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex).Item("NM").ToString
        fncGetDsp_TOKUBAI()
        subMF_Index_Get_TokNM(txtTenpo.Text, cboTOKUBAI)
        txtTOKUBAI.Focus()
    End Sub

    '**開く（下向き）
    Private Sub cboTOKUBAI_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.DropDown
        cboTOKUBAI.Width += txtTOKUBAI_NM.Width
    End Sub

    '**閉じたとき
    Private Sub cboTOKUBAI_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.DropDownClosed
        cboTOKUBAI.Width -= txtTOKUBAI_NM.Width
        txtTOKUBAI_NM.Focus()

    End Sub
    '**選択時
    Private Sub cboTOKUBAI_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTOKUBAI.SelectionChangeCommitted
        ' As with the store combo, the item order must match the rows of gdtbTOKNM. Only the code
        ' is copied here, and the name is left to fncGetDsp_TOKUBAI.
        txtTOKUBAI.Text = gdtbTOKNM.Rows(cboTOKUBAI.SelectedIndex).Item("CD").ToString
        fncGetDsp_TOKUBAI()
        txtTOKUBAI_NM.Focus()
    End Sub

#End Region

#Region "ヘッダー：適用日付"

    ''' <summary>
    ''' Opens the calendar for the clicked date box. When mFrmMCalender reports that a date was
    ''' taken, focus moves to the next control.
    ''' </summary>
    Private Sub txtDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate_From.DoubleClick, txtSDate_To.DoubleClick
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then
            SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub txtDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate_From.KeyDown, txtSDate_To.KeyDown
        If e.KeyCode = Keys.Home Then
            subShowCalendar(sender)
            If mFrmMCalender.mblnOutFlag Then
                SelectNextControl(Me.ActiveControl, True, True, True, True)
            End If
        End If
    End Sub

#End Region

#Region "商品一覧 Meisai"

    ''' <summary>
    ''' Event name 11 marks a click on a check cell. Column 8 toggles the target flag and column 9
    ''' toggles the delete flag, and each toggle updates both the cell and gudtMeisai. The array is
    ''' one-based, so grid row r maps to element r + 1.
    ''' </summary>
    Private Sub mrsMEISAI_CellNotify(sender As Object, e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles mrsMEISAI.CellNotify
        Dim intCol As Integer
        Dim intRow As Integer

        intRow = mrsMEISAI.ActiveMRowIndex
        intCol = e.Position.Column
        Select Case e.Name
            Case 10

            Case 11     'チェックセルのクリック
                Select Case intCol
                    Case 8
                        If CInt(mrsMEISAI(intRow, "ChkTaisyo").Value) = 0 Then
                            mrsMEISAI(intRow, "ChkTaisyo").Value = 1
                            gudtMeisai(intRow + 1).intTAISYO = 1
                        Else
                            mrsMEISAI(intRow, "ChkTaisyo").Value = 0
                            gudtMeisai(intRow + 1).intTAISYO = 0
                        End If
                    Case 9
                        If CInt(mrsMEISAI(intRow, "chkDelete").Value) = 0 Then
                            mrsMEISAI(intRow, "chkDelete").Value = 1
                            gudtMeisai(intRow + 1).intchkDelete = 1
                        Else
                            mrsMEISAI(intRow, "chkDelete").Value = 0
                            gudtMeisai(intRow + 1).intchkDelete = 0
                        End If
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' mblnNextMRow is set by fncCheckSet_MrsValue after a sale price is accepted. It is consumed
    ''' once here to send the edit to the NEW_DKIN column.
    ''' </summary>
    Private Sub mrsMEISAI_EnterEdit(sender As Object, e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles mrsMEISAI.EnterEdit

        If mblnNextMRow Then
            mblnNextMRow = False
            mrsMEISAI.ActiveCellKey = "NEW_DKIN"
        End If

        Select Case mrsMEISAI.ActiveCellKey
            Case "JAN"
                CntFP.mcntFPstrMsg = mXml画面定義.XmlSYOHN & "コードを入力してください"
            Case "NEW_DKIN"
                CntFP.mcntFPstrMsg = "特売の原単価（税込額）を確認、入力してください"
            Case "NEW_UKIN"
                CntFP.mcntFPstrMsg = "特売の売単価（税込額）を確認、入力してください"
            Case "chkDelete"
                CntFP.mcntFPstrMsg = "この" & mXml画面定義.XmlSYOHN & "を特売リストから削除する場合、チェックしてください"
            Case "ChkTaisyo"
                CntFP.mcntFPstrMsg = "この" & mXml画面定義.XmlSYOHN & "を特売の対象外とする場合、チェックしてください"
        End Select

        CntFP.cntsubFP_Disp(E表示)

        ' Once the grid holds more than the placeholder row, the F取込HT key is disabled and the key
        ' display is refreshed.
        If 1 < mrsMEISAI.MaxMRows Then
            mblnFkeyUse(F取込HT) = False
            subFkey_Function()
        End If

    End Sub
    ''' <summary>
    ''' Arrow keys are left to the grid. Home on the code column opens single-select product search,
    ''' limited to the current company and store and using the same price basis as the form's radio
    ''' buttons.
    ''' </summary>
    Private Sub mrsMEISAI_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles mrsMEISAI.KeyDown
        Dim intMRow As Integer

        intMRow = mrsMEISAI.ActiveMRowIndex
        If intMRow < 0 Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case Keys.Left, Keys.Right
                Exit Sub
            Case Keys.Up, Keys.Down
                Exit Sub
            Case Keys.Home
                Select Case mrsMEISAI.ActiveCellKey
                    Case "JAN"
                        Dim frmObj As New mFrmSYOHN_SELECT
                        With frmObj
                            .CommDB = gobjCommDB
                            .mintInKaisya = gintIni会社
                            .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                            .mblnMultiSelect = False
                            .mbln初期表示 = False
                            .rbn定価.Checked = rbn定価.Checked
                            .rbn売単価.Checked = rbn売単価.Checked
                            .mintSyohnTenpoLock = gintSyohnTenpoLock
                        End With

                        frmObj.ShowDialog()
                        Refresh()
                        ' On a pick, the first returned code is written into the cell and the edit
                        ' moves to NEW_DKIN. The key is marked handled so the grid does not also
                        ' act on Home.
                        If frmObj.mblnOutFlag Then
                            mrsMEISAI.ActiveCell.Text = frmObj.mudtOutSYOHN(0).lngCD.ToString
                            mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                            e.Handled = True
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Opens the same product search as Home, but only when the grid has rows. This path does not
    ''' set Handled.
    ''' </summary>
    Private Sub mrsMEISAI_DoubleClick(sender As Object, e As System.EventArgs) Handles mrsMEISAI.DoubleClick
        If 0 < mrsMEISAI.MaxMRows Then
            If mrsMEISAI.ActiveCellKey = "JAN" Then
                Dim frmObj As New mFrmSYOHN_SELECT
                With frmObj
                    .CommDB = gobjCommDB
                    .mintInKaisya = gintIni会社
                    .mintInTENPO = fncCheck_CInt(txtTenpo.Text)
                    .mblnMultiSelect = False
                    .mbln初期表示 = False
                    .rbn定価.Checked = rbn定価.Checked
                    .rbn売単価.Checked = rbn売単価.Checked
                    .mintSyohnTenpoLock = gintSyohnTenpoLock
                End With

                frmObj.ShowDialog()
                Refresh()
                If frmObj.mblnOutFlag Then
                    mrsMEISAI.ActiveCell.Text = frmObj.mudtOutSYOHN(0).lngCD.ToString
                    mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                End If
            End If
        End If
    End Sub
    Private Sub mrsMEISAI_Click(sender As Object, e As System.EventArgs) Handles mrsMEISAI.Click

    End Sub

    ''' <summary>
    ''' A failed check cancels the cell move, which keeps the user in the invalid cell.
    ''' </summary>
    Private Sub mrsMEISAI_LeaveCell(sender As Object, e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles mrsMEISAI.LeaveCell
        If fncCheckSet_MrsValue(sender) Then
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the same check when the grid loses focus with a row active, and pulls focus back on
    ''' failure.
    ''' </summary>
    Private Sub mrsMEISAI_Validated(sender As Object, e As EventArgs) Handles mrsMEISAI.Validated

        If 0 <= mrsMEISAI.ActiveMRowIndex Then
            If Not fncCheckSet_MrsValue(sender) Then
                mrsMEISAI.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the active cell and copies it into gudtMeisai, returning False to keep the user in
    ''' the cell. Before anything else, the array is grown so that index MaxMRows exists. For
    ''' example, with 5 rows and a length of 5, it is resized to 26 elements.
    ''' </summary>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object) As Boolean
        Dim decUKIN As Decimal
        Dim intMrow As Integer
        Dim intcnt As Integer
        Dim int最大値引率 As Integer
        Dim dec上代 As Decimal
        Dim int値引率 As Integer

        Dim objResult As DialogResult
        Dim strMsg As String

        decUKIN = 0
        intMrow = mrsMEISAI.ActiveMRowIndex
        strMsg = ""

        intcnt = 0
        If gudtMeisai.Length <= mrsMEISAI.MaxMRows Then
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 20)
        End If
        Select Case mrsMEISAI.ActiveCellKey

            Case "JAN"
                ' A "0" typed on the trailing placeholder row is accepted without adding a row.
                If (mrsMEISAI.ActiveCell.Text = "0") AndAlso (intMrow + 1 = mrsMEISAI.MaxMRows) Then
                    Return True

                ElseIf fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel) = False Then
                    Return False

                ElseIf gudtMeisai(intMrow + 1).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) Then
                    ' 前の行と同じなら 次へ・・・
                    Return True

                ElseIf 0 <= fncCheck_RedundantJan(intMrow) Then
                    ' 重複チェック 重複なら　エラー
                    Return False
                End If

                ' Loads the product from the master, and a non-empty result is an error text. The
                ' message box is suppressed while mblnChk_Cancel is set, but the check still
                ' fails.
                strMsg = fncCell_JAN(intMrow)
                If strMsg <> "" Then
                    ' エラーメッセージ表示されてた

                    If Not mblnChk_Cancel Then
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return False
                End If
                ' Entering a code on the placeholder row turns it into a numbered row and adds a
                ' new "*" row. For example, with MaxMRows at 3 and row index 2 active, that row is
                ' captioned "3" and row 3 becomes "*".
                If intMrow + 1 = mrsMEISAI.MaxMRows Then
                    mrsMEISAI.RowHeaders(intMrow, 0, 0).Caption = (intMrow + 1).ToString
                    mrsMEISAI.MaxMRows += 1
                    mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
                End If

            Case "NEW_DKIN"
                ' CDec is applied to the cell text as entered, so the cell must hold a number
                ' here.
                gudtMeisai(intMrow + 1).decDKIN = CDec(mrsMEISAI.ActiveCell.Text)

            Case "NEW_UKIN"
                dec上代 = CDec(mrsMEISAI(intMrow, "UKIN").Value)
                int最大値引率 = 100 - gintLimit
                If NnsTextBox.NnsTextBox.NnsExitCheckSh Then
                    If 0 < dec上代 Then
                        ' The discount rate is computed against the product's regular sale price
                        ' and rounded by CInt. For example, a price of 1000 and a new price of 250
                        ' give 75, which prompts when the limit is 30 (maximum 70). A new price of
                        ' 650 gives 35 and passes. A regular price of zero or less skips the
                        ' check.
                        int値引率 = CInt((dec上代 - CDec(mrsMEISAI.ActiveCell.Text)) / dec上代 * 100)
                        If int値引率 > int最大値引率 Then
                            strMsg = "値引率 = " & Strings.StrConv(int値引率.ToString, VbStrConv.Wide) & "％です。" & vbCrLf _
                                     & "値引限度率（" & Strings.StrConv(int最大値引率.ToString, VbStrConv.Wide) & "％）以上になりますが よろしいですか？"
                            objResult = MessageBox.Show(strMsg, "確認",
                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                            ' Declining returns False before the array is updated, so the new sale
                            ' price is not stored.
                            If objResult <> DialogResult.Yes Then
                                Return False
                            End If
                        End If
                    End If
                End If
                gudtMeisai(intMrow + 1).decUKIN = CDec(mrsMEISAI.ActiveCell.Text)
                ' The jump flag is set only for rows before the last real row. For example, with 4
                ' rows (3 real plus the placeholder), rows 0 and 1 set it and row 2 does not.
                If intMrow < mrsMEISAI.MaxMRows - 2 Then
                    mblnNextMRow = True

                End If
        End Select

        Return True

    End Function
    ''' <summary>
    ''' Looks up the active cell's code for the current company and store. A lookup failure and a
    ''' positive deletion date both return the not-registered message. On success, the display cells
    ''' and gudtMeisai are filled and "" is returned.
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer) As String
        Dim strMsg As String = ""

        ' A fresh one-element array replaces the shared object's data, so any earlier product data
        ' there is discarded.
        gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
        With gobjSYOHN
            With .mudtSYOHN(0)
                .mintKAISYA = gintIni会社
                .mintTENPO = fncCheck_CInt(txtTenpo.Text)
                .mlngCD = CLng(mrsMEISAI.ActiveCell.Text)
            End With

            '*** 商品マスター検索 ***
            If Not .fnc商品_get() Then
                Return gstrMsg商品未登録
            ElseIf Not (.mudtSYOHN(0).mintDELDATE <= 0) Then
                Return gstrMsg商品未登録
            End If

            ' 表示
            mrsMEISAI(intMRow, "JAN_NM").Value = .mudtSYOHN(0).mstrNM               'M2523 追加
            mrsMEISAI(intMRow, "BUMON").Value = .mudtSYOHN(0).mintBUMON             ' 追加 2016/06/06
            mrsMEISAI(intMRow, "TEIKA").Value = .mudtSYOHN(0).mdecTEIKA
            mrsMEISAI(intMRow, "DKIN").Value = .mudtSYOHN(0).mdecDKINS
            mrsMEISAI(intMRow, "UKIN").Value = .mudtSYOHN(0).mdecUKINS

            ' 配列セット
            subSet_MeisaiArray(intMRow, .mudtSYOHN(0))
            ' The new cost is defaulted to the master cost only while it is still zero, so a value
            ' the user already entered is kept.
            If CDec(mrsMEISAI(intMRow, "NEW_DKIN").Value) = 0 Then
                mrsMEISAI(intMRow, "NEW_DKIN").Value = mrsMEISAI(intMRow, "DKIN").Value
            End If

            ' When gobjTOKBI does not allow target-flag changes, that row's ChkTaisyo cell is made
            ' non-activatable.
            If Not gobjTOKBI.mblnTAISYO_Add Then        '特売対象外商品（特売追加）エラー
                mrsMEISAI(intMRow, "ChkTaisyo").CanActivate = False
            End If

        End With

        Return ""

    End Function
    ''' <summary>
    ''' Stamps the detail element with the product code and MIX value, and copies the current header
    ''' date and time range into every detail. The times are multiplied by 100, so 930 is stored as
    ''' 93000.
    ''' </summary>
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)
        Dim intRowPlus As Integer

        intRowPlus = intMRow + 1
        With gudtMeisai(intRowPlus)
            .lngJAN = udtSYOHN.mlngCD
            .intSTRDATE = fncCheck_CInt(txtSDate_From.Text)
            .intENDDATE = fncCheck_CInt(txtSDate_To.Text)
            .intSTRTIME = fncCheck_CInt(txtSTIME_From.Text) * 100
            .intENDTIME = fncCheck_CInt(txtSTIME_To.Text) * 100
            .intMIX = udtSYOHN.mintMIX
        End With
    End Sub
    ''' <summary>
    ''' Redraws gudtMeisai and gudtEtc elements intStart to intReadMax into grid rows one lower,
    ''' plus a trailing "*" row. For example, intReadMax 3 gives 4 grid rows: rows 0 to 2 filled and
    ''' row 3 as the placeholder.
    ''' </summary>
    Private Sub sub表示MrsGrid(ByVal intReadMax As Integer, Optional ByVal intStart As Integer = 1)
        Dim intRow As Integer
        Dim intLNO As Integer

        intRow = 0
        intLNO = 0
        mrsMEISAI.MaxMRows = intReadMax + 1

        '表示
        For intLNO = intStart To intReadMax
            intRow = intLNO - 1
            With gudtMeisai(intLNO)
                mrsMEISAI(intRow, "JAN").Value = .lngJAN
                mrsMEISAI(intRow, "JAN_NM").Value = gudtEtc(intLNO).strJAN_NM         ' 追加 M2523
                mrsMEISAI(intRow, "BUMON").Value = gudtEtc(intLNO).intBumon           '追加 2016/06/06
                mrsMEISAI(intRow, "TEIKA").Value = gudtEtc(intLNO).decTEIKA_SYOHN
                mrsMEISAI(intRow, "NEW_DKIN").Value = .decDKIN
                mrsMEISAI(intRow, "NEW_UKIN").Value = .decUKIN
                mrsMEISAI(intRow, "DKIN").Value = gudtEtc(intLNO).decDKINS_SYOHN
                mrsMEISAI(intRow, "UKIN").Value = gudtEtc(intLNO).decUKINS_SYOHN
                mrsMEISAI(intRow, "chkDelete").Value = CBool(.intchkDelete)
                ' When target-flag changes are not allowed, the stored flag is ignored. The cell
                ' shows False and cannot be activated.
                If Not gobjTOKBI.mblnTAISYO_Add Then        '特売対象外商品（特売追加）不可
                    mrsMEISAI(intRow, "ChkTaisyo").Value = False
                    mrsMEISAI(intRow, "ChkTaisyo").CanActivate = False
                Else
                    mrsMEISAI(intRow, "ChkTaisyo").Value = CBool(.intTAISYO)
                End If
            End With
        Next

        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
    End Sub
#End Region


End Class
