''' <summary>
''' ヘッダー入力：店舗・特売番号・日付・時刻・既存特売の読込（issue 3）
''' </summary>
Public Class ヘッダーTests

    ''' <summary>
    ''' Sale 5 belongs to store 1 and sale 8 to store 2. Times are stored as HHmmss numbers, so
    ''' 90000 and 183000 show as 09:00 and 18:30. The zero times of sale 8 are not displayed by any
    ''' test.
    ''' </summary>
    Private Const C_TOKNM As String = "INSERT INTO TOKNM VALUES (1, 1, 5, '夏の特売', 20260701, 20260731, 90000, 183000), (1, 2, 8, '駅前の特売', 20260801, 20260802, 0, 0);"
    ''' <summary>
    ''' Two detail lines for sale 5: JAN 016 (りんご) and JAN 047, whose SYOHN row is deleted. Loading
    ''' sale 5 shows these two rows plus the "*" entry row, which is why MaxMRows is 3.
    ''' </summary>
    Private Const C_TOKBI As String = "INSERT INTO TOKBI VALUES (1, 1, 5, 1, 4900000000016, 70, 99, 0, 20260701, 20260731, 90000, 183000, 0, 1, 'MT0510B', 1)," &
                                      " (1, 1, 5, 2, 4900000000047, 5, 15, 1, 20260701, 20260731, 90000, 183000, 0, 1, 'MT0510B', 1);"

    ''' <summary>
    ''' Queues an answer for the next frmMs_Get search dialog that selects the given row and presses
    ''' OK.
    ''' </summary>
    Private Shared Sub subPick(ByVal intRow As Integer)
        subOnDialog(Of frmMs_Get)(Sub(d)
                                      d.dgvList.CurrentCell = d.dgvList.Rows(intRow).Cells(0)
                                      d.btnOK.PerformClick()
                                  End Sub)
    End Sub

    <Fact>
    Public Sub 店舗コードで店名と特売一覧を表示し検索と一覧から選べる()
        subRun(Sub(frm)
                   subType(frm.txtTenpo, "2", frm.txtTOKUBAI)
                   Assert.Equal("駅前店", frm.lblTenpoNM.Text)
                   Assert.Equal(1, frm.cboTOKUBAI.Items.Count)
                   Assert.Contains("駅前の特売", frm.cboTOKUBAI.Items(0).ToString)
                   ' Store 9 is not in TENPO, so its name shows as 未登録 and its sale list is empty.
                   subType(frm.txtTenpo, "9", frm.txtTOKUBAI)
                   Assert.Equal("未登録", frm.lblTenpoNM.Text)
                   Assert.Equal(0, frm.cboTOKUBAI.Items.Count)
                   'Home で店舗検索（マスター 3）
                   subPick(2)
                   frm.txtTenpo.Focus()
                   subKey(frm.txtTenpo, Keys.Home)
                   ' The test expects gFrmMs_Get to still hold the master number the screen passed
                   ' to the search dialog, here 3.
                   Assert.Equal(3, gFrmMs_Get.mintInMaster)
                   Assert.Equal("3", frm.txtTenpo.Text)
                   Assert.Equal("港店", frm.lblTenpoNM.Text)
                   '一覧から選ぶ
                   frm.cboTenpo.SelectedIndex = 1
                   GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.cboTenpo, {EventArgs.Empty})
                   Assert.Equal("2", frm.txtTenpo.Text)
                   Assert.Equal("駅前店", frm.lblTenpoNM.Text)
                   Assert.Equal(1, frm.cboTOKUBAI.Items.Count)
               End Sub, strSQL:=C_TOKNM)
    End Sub

    <Fact>
    Public Sub 特売番号で名称と期間を表示し検索で選べる()
        subRun(Sub(frm)
                   subType(frm.txtTOKUBAI, "5", frm.txtTOKUBAI_NM)
                   Assert.Equal("夏の特売", frm.txtTOKUBAI_NM.Text)
                   ' Sale 5's stored period and its HHmmss times are shown in the screen's
                   ' yyyy/MM/dd and HH:mm formats.
                   Assert.Equal("2026/07/01", frm.txtSDate_From.Text)
                   Assert.Equal("2026/07/31", frm.txtSDate_To.Text)
                   Assert.Equal("09:00", frm.txtSTIME_From.Text)
                   Assert.Equal("18:30", frm.txtSTIME_To.Text)
                   '未登録の番号は画面定義の初期値
                   subType(frm.txtTOKUBAI, "7", frm.txtTOKUBAI_NM)
                   Assert.Equal("", frm.txtTOKUBAI_NM.Text)
                   Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txtSDate_From.Text)
                   Assert.Equal("00:00", frm.txtSTIME_From.Text)
                   Assert.Equal("23:59", frm.txtSTIME_To.Text)
                   'Home で店舗の特売を検索（マスター 20、条件は店舗）
                   subOnDialog(Of frmMs_Get)(Sub(d)
                                                 ' Store 1 has only sale 5 in TOKNM, so the list has
                                                 ' one row. OK on that row brings sale 5 back.
                                                 Assert.Equal(1, d.dgvList.Rows.Count)
                                                 d.btnOK.PerformClick()
                                             End Sub)
                   frm.txtTOKUBAI.Focus()
                   subKey(frm.txtTOKUBAI, Keys.Home)
                   Assert.Equal(20, gFrmMs_Get.mintInMaster)
                   ' The search condition is the current store, 1.
                   Assert.Equal(1, gFrmMs_Get.mlngInCond1_From)
                   Assert.Equal("5", frm.txtTOKUBAI.Text)
                   Assert.Equal("夏の特売", frm.txtTOKUBAI_NM.Text)
                   '一覧から選ぶ
                   subType(frm.txtTOKUBAI, "7", frm.txtTOKUBAI_NM)
                   frm.cboTOKUBAI.SelectedIndex = 0
                   GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.cboTOKUBAI, {EventArgs.Empty})
                   Assert.Equal("5", frm.txtTOKUBAI.Text)
                   Assert.Equal("2026/07/31", frm.txtSDate_To.Text)
               End Sub, strSQL:=C_TOKNM)
    End Sub

    <Fact>
    Public Sub 日付はカレンダーで選び正しくない日付は入力できない()
        subRun(Sub(frm)
                   ' The calendar answer sets a date and presses OK. After that, focus is expected
                   ' to move on to the end date.
                   subOnDialog(Of frmMCalender)(Sub(d)
                                                    d.calDate.SetDate(#12/24/2026#)
                                                    d.btnOK.PerformClick()
                                                End Sub)
                   frm.txtSDate_From.Focus()
                   subKey(frm.txtSDate_From, Keys.Home)
                   Assert.Equal("2026/12/24", frm.txtSDate_From.Text)
                   Assert.Same(frm.txtSDate_To, frm.ActiveControl)
                   '正しくない日付
                   subType(frm.txtSDate_To, "20261332", frm.txtSTIME_From)
                   Assert.Contains("入力の日付が正しくありません", glstMsg)
                   Assert.Same(frm.txtSDate_To, frm.ActiveControl)
               End Sub)
    End Sub

    <Fact>
    Public Sub 項目に入るとガイダンスを表示し上下キーで移動する()
        subRun(Sub(frm)
                   frm.txtTOKUBAI_NM.Focus()
                   subPump(50)
                   Assert.Equal("特売名称を入力して下さい。", fncCtl(frm.CntFP, "lblMsg").Text)
                   frm.txtSDate_From.Focus()
                   ' The Up and Down keys are sent to the form itself rather than to the text box,
                   ' and are expected to move between fields.
                   subKey(frm, Keys.Down)
                   Assert.Same(frm.txtSDate_To, frm.ActiveControl)
                   Assert.Equal("適用終了日付を入力して下さい。（Home：カレンダー）", fncCtl(frm.CntFP, "lblMsg").Text)
                   subKey(frm, Keys.Up)
                   Assert.Same(frm.txtSDate_From, frm.ActiveControl)
               End Sub)
    End Sub

    <Fact>
    Public Sub 終了時刻のEnterで新規モードになる()
        subRun(Sub(frm)
                   subType(frm.txtTOKUBAI, "12", frm.txtTOKUBAI_NM)
                   subType(frm.txtTOKUBAI_NM, "冬の特売", frm.txtSTIME_To)
                   subKey(frm.txtSTIME_To, Keys.Enter)
                   ' Sale 12 has no TOKNM row, so it opens as 新規 with only the "*" entry row. The
                   ' store and sale code are locked, F5 and F12 are enabled and F1 is not.
                   Assert.Equal("新規", frm.lbl処理区分.Text)
                   Assert.Equal(gcolB新規, frm.BackColor)
                   Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
                   Assert.Equal("*", frm.mrsMEISAI.RowHeaders(0, 0, 0).Caption)
                   Assert.False(frm.txtTenpo.Enabled)
                   Assert.False(frm.txtTOKUBAI.Enabled)
                   Assert.True(fncCtl(frm.CntFP, "btnF12").Enabled)
                   Assert.True(fncCtl(frm.CntFP, "btnF5").Enabled)
                   Assert.False(fncCtl(frm.CntFP, "btnF1").Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub 既存の特売は変更モードで明細を表示する()
        subRun(Sub(frm)
                   ' Validation on leaving the code box loads sale 5. Enter is then sent straight
                   ' to the end time without focusing it.
                   subType(frm.txtTOKUBAI, "5", frm.txtTOKUBAI_NM)
                   subKey(frm.txtSTIME_To, Keys.Enter)
                   Assert.Equal("変更", frm.lbl処理区分.Text)
                   Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
                   Assert.Equal("りんご", frm.mrsMEISAI(0, "JAN_NM").Value)
                   Assert.Equal(10, CInt(frm.mrsMEISAI(0, "BUMON").Value))
                   Assert.Equal(1000D, CDec(frm.mrsMEISAI(0, "TEIKA").Value))
                   Assert.Equal(99D, CDec(frm.mrsMEISAI(0, "NEW_UKIN").Value))
                   Assert.Equal(0, gudtEtc(1).intTax)
                   '削除済みの商品は未登録
                   Assert.Equal("商品 未登録", frm.mrsMEISAI(1, "JAN_NM").Value)
                   Assert.True(CBool(frm.mrsMEISAI(1, "ChkTaisyo").Value))
                   Assert.False(frm.txtTenpo.Enabled)
                   Assert.False(frm.txtTOKUBAI.Enabled)
               End Sub, strSQL:=C_TOKNM & C_TOKBI)
    End Sub

    <Fact>
    Public Sub 終了時刻のEnterで入力の誤りを知らせる()
        subRun(Sub(frm)
                   '正しくない時刻
                   frm.txtSTIME_To.Text = "2575"
                   subKey(frm.txtSTIME_To, Keys.Enter)
                   Assert.Contains("適用終了時刻が正しくありません。", glstMsg)
                   '未入力の項目
                   frm.txtSTIME_To.Text = "18:00"
                   subType(frm.txtTOKUBAI, "12", frm.txtTOKUBAI_NM)
                   subKey(frm.txtSTIME_To, Keys.Enter)
                   Assert.Contains("特売名称の入力がありません", glstMsg)
                   '未登録の店舗
                   frm.txtTOKUBAI_NM.Text = "冬"
                   frm.txtTenpo.Text = "9"
                   subKey(frm.txtSTIME_To, Keys.Enter)
                   Assert.Contains("店舗番号の登録がありません", glstMsg)
                   Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
                   Assert.Equal("", frm.lbl処理区分.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub 特売番号のEnterで既存の特売を読込む()
        subRun(Sub(frm)
                   frm.txtTOKUBAI.Focus()
                   ' Enter on the sale code box, without leaving it, is expected to load existing
                   ' sale 5 in change mode, just as Enter on the end time does.
                   frm.txtTOKUBAI.Text = "5"
                   subKey(frm.txtTOKUBAI, Keys.Enter)
                   Assert.Equal("変更", frm.lbl処理区分.Text)
                   Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
                   Assert.Equal(4900000000016, CLng(frm.mrsMEISAI(0, "JAN").Value))
               End Sub, strSQL:=C_TOKNM & C_TOKBI)
    End Sub

End Class
