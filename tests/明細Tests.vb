''' <summary>
''' 明細：商品コード・特売原単価・売単価・商品選択・対象外と削除（issue 4）
''' </summary>
Public Class 明細Tests

    ''' <summary>
    ''' JAN codes of apple and orange in the test data.
    ''' </summary>
    Private Const C_りんご As String = "4900000000016"
    Private Const C_みかん As String = "4900000000023"

    ''' <summary>
    ''' 商品選択で 検索 して intRow の行を選ぶ
    ''' </summary>
    Private Shared Sub subSelect(ByVal ParamArray intRow() As Integer)
        ' In the product-select dialog: search, clear the default selection so that only the given
        ' rows are selected, then press OK.
        subOnDialog(Of frmSYOHN_SELECT.mFrmSYOHN_SELECT)(Sub(d)
                                                             d.btn検索.PerformClick()
                                                             d.dgvSYOHN.ClearSelection()
                                                             For Each i As Integer In intRow
                                                                 d.dgvSYOHN.Rows(i).Selected = True
                                                             Next
                                                             d.btnOK.PerformClick()
                                                         End Sub)
    End Sub

    <Fact>
    Public Sub 商品コードで商品を表示して行を追加する()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   Assert.Equal("商品コードを入力してください", fncCtl(frm.CntFP, "lblMsg").Text)
                   ' An apple code fills name, department 10, list price 1000, current price 120
                   ' and a proposed cost of 80. It also adds a "*" row and numbers the first row
                   ' "1".
                   subInput(frm, C_りんご)
                   With frm.mrsMEISAI
                       Assert.Equal("りんご", .Item(0, "JAN_NM").Value)
                       Assert.Equal(10, CInt(.Item(0, "BUMON").Value))
                       Assert.Equal(1000D, CDec(.Item(0, "TEIKA").Value))
                       Assert.Equal(120D, CDec(.Item(0, "UKIN").Value))
                       Assert.Equal(80D, CDec(.Item(0, "NEW_DKIN").Value))
                       Assert.Equal("1", .RowHeaders(0, 0, 0).Caption)
                       Assert.Equal(2, .MaxMRows)
                       Assert.Equal("*", .RowHeaders(1, 0, 0).Caption)
                       Assert.Equal("NEW_DKIN", .ActiveCellKey)
                       Assert.Equal("特売の原単価（税込額）を確認、入力してください", fncCtl(frm.CntFP, "lblMsg").Text)
                       ' F5 is disabled while the cursor is in the cost cell.
                       Assert.False(fncCtl(frm.CntFP, "btnF5").Enabled)
                       ' Cost 70 and price 99 go into gudtMeisai(1), and the cursor moves to the
                       ' next row's JAN cell.
                       subInput(frm, "70")
                       subInput(frm, "99")
                       Assert.Equal(70D, gudtMeisai(1).decDKIN)
                       Assert.Equal(99D, gudtMeisai(1).decUKIN)
                       Assert.Equal(1, .ActiveMRowIndex)
                       Assert.Equal("JAN", .ActiveCellKey)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub 未登録と重複の商品コードはセルに留まり0で抜けられる()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   subInput(frm, C_りんご)
                   subInput(frm, "80")
                   subInput(frm, "120")
                   With frm.mrsMEISAI
                       '未登録
                       subInput(frm, "4900000000092")
                       Assert.Contains("商品 未登録", glstMsg)
                       Assert.Equal("JAN", .ActiveCellKey)
                       Assert.Equal(2, .MaxMRows)
                       '削除済み
                       subInput(frm, "4900000000047")
                       ' A deleted product is also rejected. The count of 2 means one message for
                       ' each rejected code so far, and the rows stay the same.
                       Assert.Equal(2, glstMsg.Count)
                       Assert.Equal(2, .MaxMRows)
                       '重複
                       subInput(frm, C_りんご)
                       ' The duplicate message names both rows counting from 1, and the cursor
                       ' stays on row index 1.
                       Assert.Contains("2行目と 1行目の商品コードが同じです", glstMsg)
                       Assert.Equal("JAN", .ActiveCellKey)
                       Assert.Equal(1, .ActiveMRowIndex)
                       '"*" 行は 0 で抜けられる
                       subInput(frm, "0")
                       Assert.Equal("NEW_DKIN", .ActiveCellKey)
                       Assert.Equal(2, .MaxMRows)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub 値引限度を超える売単価は確認しいいえで留まり次は次行の原単価()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   subInput(frm, C_りんご)
                   subInput(frm, "80")
                   subInput(frm, "100")
                   subInput(frm, C_みかん)
                   With frm.mrsMEISAI
                       '1 行目の売単価へ戻って 50 円（120 円の 58% 引）
                       .ActiveMRowIndex = 0
                       .ActiveCellKey = "NEW_UKIN"
                       ' Answering No keeps the earlier 100 and leaves the cursor in the price
                       ' cell.
                       subMsg(DialogResult.No)
                       subInput(frm, "50")
                       Assert.Contains(glstMsg, Function(s) s.StartsWith("値引率 = ５８％です。"))
                       Assert.Equal("NEW_UKIN", .ActiveCellKey)
                       Assert.Equal(100D, gudtMeisai(1).decUKIN)
                       ' Answering Yes stores 50 and moves the cursor to the next row's cost cell.
                       subMsg(DialogResult.Yes)
                       subInput(frm, "50")
                       Assert.Equal(50D, gudtMeisai(1).decUKIN)
                       Assert.Equal(1, .ActiveMRowIndex)
                       Assert.Equal("NEW_DKIN", .ActiveCellKey)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub 商品選択で１品と複数品を選び重複は除く()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   'Home で１品
                   subSelect(0)
                   ' Home in the sheet opens the product selection for one item; row 0 there is
                   ' apple.
                   subKey(frm.mrsMEISAI, Keys.Home)
                   Assert.Equal(C_りんご, CStr(frm.mrsMEISAI(0, "JAN").Value))
                   Assert.Equal("りんご", frm.mrsMEISAI(0, "JAN_NM").Value)
                   Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
                   'F7 で複数品（りんごは既にある）。チェック欄でシートに押す（選択画面は１度だけ開く）
                   subSelect(0, 1, 2)
                   subClick(frm, 0, 8)
                   subKeyMsg(frm.mrsMEISAI, Keys.F7)
                   subPump(300)
                   Assert.DoesNotContain("予定外の画面: mFrmSYOHN_SELECT", glstMsg)
                   ' Apple is already entered, so it is named in the message and skipped. That
                   ' gives four rows: apple, orange, pen and "*". Orange's proposed cost is 85.
                   Assert.Contains("既に入力されている商品がありました。 " & C_りんご & "  等。" & vbCrLf & "これらは追加登録されません。", glstMsg)
                   With frm.mrsMEISAI
                       Assert.Equal(4, .MaxMRows)
                       Assert.Equal("みかん", .Item(1, "JAN_NM").Value)
                       Assert.Equal("ペン", .Item(2, "JAN_NM").Value)
                       Assert.Equal(85D, CDec(.Item(1, "NEW_DKIN").Value))
                       Assert.Equal("2", .RowHeaders(1, 0, 0).Caption)
                       Assert.Equal("*", .RowHeaders(3, 0, 0).Caption)
                   End With
                   Assert.Equal(4900000000030, gudtMeisai(3).lngJAN)
               End Sub)
    End Sub

    <Fact>
    Public Sub 対象外と削除のチェックと一括設定()
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   subInput(frm, C_りんご)
                   subInput(frm, "80")
                   subInput(frm, "120")
                   subInput(frm, C_みかん)
                   With frm.mrsMEISAI
                       ' Column 8 is ChkTaisyo and column 9 is chkDelete. Each click toggles both
                       ' the cell and the matching gudtMeisai flag between 1 and 0.
                       subClick(frm, 0, 8)
                       Assert.True(CBool(.Item(0, "ChkTaisyo").Value))
                       Assert.Equal(1, gudtMeisai(1).intTAISYO)
                       subClick(frm, 1, 9)
                       Assert.True(CBool(.Item(1, "chkDelete").Value))
                       Assert.Equal(1, gudtMeisai(2).intchkDelete)
                       subClick(frm, 1, 9)
                       Assert.Equal(0, gudtMeisai(2).intchkDelete)
                       ' Bulk keys: 9 clears and 10 sets the exclusion flag, and 22 and 21
                       ' (Shift+F10 and Shift+F9) set and clear the delete flag. Each assertion
                       ' checks one row.
                       frm.CntFP.cntFkey_Down_Chk(9)
                       Assert.False(CBool(.Item(0, "ChkTaisyo").Value))
                       Assert.Equal(0, gudtMeisai(1).intTAISYO)
                       frm.CntFP.cntFkey_Down_Chk(10)
                       Assert.True(CBool(.Item(1, "ChkTaisyo").Value))
                       Assert.Equal(1, gudtMeisai(2).intTAISYO)
                       frm.CntFP.cntFkey_Down_Chk(22)
                       Assert.True(CBool(.Item(0, "chkDelete").Value))
                       Assert.Equal(1, gudtMeisai(1).intchkDelete)
                       frm.CntFP.cntFkey_Down_Chk(21)
                       Assert.False(CBool(.Item(1, "chkDelete").Value))
                       Assert.Equal(0, gudtMeisai(2).intchkDelete)
                   End With
               End Sub)
    End Sub

    <Fact>
    Public Sub 対象外を使わない設定ではチェックできない()
        subRun(Sub(frm)
                   ' With exclusion turned off, column 8 has no caption, its cell cannot be
                   ' activated, F9 is disabled and clicks change nothing.
                   Assert.Equal("", frm.mrsMEISAI.ColumnHeaders(8, 0).Caption)
                   subSale(frm, "12", "冬の特売")
                   subInput(frm, C_りんご)
                   Assert.False(frm.mrsMEISAI(0, "ChkTaisyo").CanActivate)
                   Assert.False(fncCtl(frm.CntFP, "btnF9").Enabled)
                   subClick(frm, 0, 8)
                   Assert.False(CBool(frm.mrsMEISAI(0, "ChkTaisyo").Value))
                   Assert.Equal(0, gudtMeisai(1).intTAISYO)
               End Sub, strSetting:="Xml特売対象外追加=0")
    End Sub

End Class
