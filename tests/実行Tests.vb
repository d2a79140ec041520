''' <summary>
''' F12 実行：選んだ店舗への特売の登録（issue 6）
''' </summary>
Public Class 実行Tests

    ''' <summary>
    ''' 配信店舗を選んで実行（intTenpo の店舗を追加でチェック）
    ''' </summary>
    Private Shared Sub subHaisin(ByVal ParamArray intTenpo() As Integer)
        ' Handles the store-selection dialog when it opens: it checks each listed store whose
        ' number is in intTenpo, then presses OK. With no arguments, only the stores the dialog
        ' already checks stay checked. The tests show this is store 1 alone.
        subOnDialog(Of frmMT0510B_配信)(Sub(d)
                                            For i As Integer = 0 To d.clbTenpo.Items.Count - 1
                                                ' Val takes the leading number of the item text, so
                                                ' an item such as "2 ..." gives 2. Text without a
                                                ' leading number gives 0 and matches nothing.
                                                If intTenpo.Contains(CInt(Val(d.clbTenpo.Items(i).ToString))) Then d.clbTenpo.SetItemChecked(i, True)
                                            Next
                                            d.btnOK.PerformClick()
                                        End Sub)
    End Sub

    ''' <summary>
    ''' 特売 12：りんご（原 70・売 99）、みかん（削除）
    ''' </summary>
    Private Shared Sub subKeySale(ByVal frm As frmMT0510B)
        ' Sets up sale 12 with apple (cost 70, price 99) and orange. The click on row 1, column 9
        ' marks orange for deletion, so only apple is written.
        subSale(frm, "12", "冬の特売")
        subInput(frm, "4900000000016")
        subInput(frm, "70")
        subInput(frm, "99")
        subInput(frm, "4900000000023")
        subClick(frm, 1, 9)
    End Sub

    <Fact>
    Public Sub 選んだ店舗に特売を登録し読み直すと変更モード()
        ' Registers to store 1 plus store 2, then reloads and re-registers to store 1 only,
        ' checking both writes.
        subRun(Sub(frm)
                   subKeySale(frm)
                   frm.txtSTIME_From.Text = "09:30"
                   subHaisin(2)
                   frm.CntFP.cntFkey_Down_Chk(12)
                   subPump(100)
                   ' After a successful registration the form clears: the sale number is empty and
                   ' the sheet has no rows.
                   Assert.Equal("特売番号 : 12 を  配信店舗数 : 2件に登録しました。", fncCtl(frm.CntFP, "lblMsg").Text)
                   Assert.Equal("", frm.txtTOKUBAI.Text)
                   Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
                   Dim dtb As DataTable = fncQuery("SELECT TENPO, NM, STRDATE, STRTIME, ENDTIME FROM TOKNM WHERE CD = 12 ORDER BY TENPO")
                   Assert.Equal(2, dtb.Rows.Count)
                   Assert.Equal(2, CInt(dtb.Rows(1)("TENPO")))
                   Assert.Equal("冬の特売", dtb.Rows(0)("NM"))
                   ' The start date defaults to today as yyyyMMdd. The typed 09:30 is stored as
                   ' 93000 and the default end of 23:59 as 235900, both in hhmmss form.
                   Assert.Equal(CInt(Format(Today, "yyyyMMdd")), CInt(dtb.Rows(0)("STRDATE")))
                   Assert.Equal(93000, CInt(dtb.Rows(0)("STRTIME")))
                   Assert.Equal(235900, CInt(dtb.Rows(0)("ENDTIME")))
                   ' TOKBI and STOKBI each get one apple row per store. Orange, marked for
                   ' deletion, is absent, so the count is 2 and not 4.
                   For Each strTable As String In {"TOKBI", "STOKBI"}
                       dtb = fncQuery("SELECT TENPO, JAN, DKIN, UKIN, TAISYO, TNMTNO, PGMID, TANTO FROM " & strTable & " WHERE CD = 12 ORDER BY TENPO")
                       Assert.Equal(2, dtb.Rows.Count)
                       Assert.Equal(4900000000016, CLng(dtb.Rows(0)("JAN")))
                       Assert.Equal(70D, CDec(dtb.Rows(0)("DKIN")))
                       Assert.Equal(99D, CDec(dtb.Rows(0)("UKIN")))
                       Assert.Equal(7, CInt(dtb.Rows(0)("TNMTNO")))
                       Assert.Equal("MT0510B", dtb.Rows(0)("PGMID"))
                       ' TANTO 1 is the operator active at startup (00001).
                       Assert.Equal(1L, CLng(dtb.Rows(0)("TANTO")))
                   Next
                   '読み直して売単価を変え、本店だけに再登録
                   subSale(frm, "12")
                   ' Reloading an existing number switches the form to change mode, with the apple
                   ' row plus the blank "*" row.
                   Assert.Equal("変更", frm.lbl処理区分.Text)
                   Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
                   frm.mrsMEISAI.ActiveMRowIndex = 0
                   frm.mrsMEISAI.ActiveCellKey = "NEW_UKIN"
                   subInput(frm, "95")
                   ' No extra store is checked, so only store 1 is rewritten: store 1 gets 95
                   ' while store 2 keeps 99.
                   subHaisin()
                   frm.CntFP.cntFkey_Down_Chk(12)
                   subPump(100)
                   dtb = fncQuery("SELECT TENPO, UKIN FROM TOKBI WHERE CD = 12 ORDER BY TENPO")
                   Assert.Equal(2, dtb.Rows.Count)
                   Assert.Equal(95D, CDec(dtb.Rows(0)("UKIN")))
                   Assert.Equal(99D, CDec(dtb.Rows(1)("UKIN")))
               End Sub)
    End Sub

    <Fact>
    Public Sub 登録前の誤りと取消では書かない()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   ' F12 with no rows only shows the message and opens no dialog.
                   frm.CntFP.cntFkey_Down_Chk(12)
                   Assert.Equal("登録データがありません。", fncCtl(frm.CntFP, "lblMsg").Text)
                   subInput(frm, "4900000000016")
                   frm.txtTOKUBAI_NM.Text = ""
                   ' A blank sale name stops F12 with an error before the store dialog.
                   frm.CntFP.cntFkey_Down_Chk(12)
                   Assert.Contains("特売名称の入力がありません", glstMsg)
                   frm.txtTOKUBAI_NM.Text = "冬の特売"
                   '明細の入力中に F12、配信店舗の選択を取消（画面は１度だけ開く）
                   frm.mrsMEISAI.Focus()
                   subPump(50)
                   subOnDialog(Of frmMT0510B_配信)(Sub(d) d.btnCancel.PerformClick())
                   subKeyMsg(frm.mrsMEISAI.EditingControl, Keys.F12)
                   subPump(300)
                   Assert.DoesNotContain("予定外の画面: frmMT0510B_配信", glstMsg)
                   ' Cancelling the store dialog writes nothing and keeps apple plus the "*" row.
                   Assert.Equal(0, fncQuery("SELECT * FROM TOKNM").Rows.Count)
                   Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
               End Sub)
    End Sub

    <Fact>
    Public Sub 書込みに失敗したら何も書かない()
        subRun(Sub(frm)
                   subKeySale(frm)
                   ' Renaming STOKBI makes the write fail part way. The test expects TOKNM and
                   ' TOKBI to stay empty as well, and the sheet to keep its three rows (apple,
                   ' orange, "*").
                   subExec("ALTER TABLE STOKBI RENAME TO STOKBI_X")
                   subHaisin()
                   frm.CntFP.cntFkey_Down_Chk(12)
                   subPump(100)
                   Assert.Contains("特売番号 : 12 の登録(削除)に失敗しました。", glstMsg)
                   Assert.Equal(0, fncQuery("SELECT * FROM TOKNM").Rows.Count)
                   Assert.Equal(0, fncQuery("SELECT * FROM TOKBI").Rows.Count)
                   Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
               End Sub, strSQL:="DROP TABLE IF EXISTS STOKBI_X;")
        ' Drops the renamed table after the run so later tests do not find it.
        subExec("DROP TABLE IF EXISTS STOKBI_X")
    End Sub

End Class
