''' <summary>
''' F6 値引（issue 5）
''' </summary>
Public Class 値引Tests

    ''' <summary>
    ''' りんご（定価 1000・食品）とペン（定価 100・非課税の雑貨）の明細に値引率で F6（はい）
    ''' </summary>
    Private Shared Sub subF6(ByVal strRate As String, ByVal act As Action(Of frmMT0510B), Optional ByVal strSetting As String = "")
        ' Enters two detail rows before F6: apple by its code with cost 80 and price 120, then pen
        ' by its code. The asserts read them as gudtMeisai(1) for apple and gudtMeisai(2) for pen,
        ' while the sheet rows count from 0.
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   subInput(frm, "4900000000016")
                   subInput(frm, "80")
                   subInput(frm, "120")
                   subInput(frm, "4900000000030")
                   frm.txt値引率.Text = strRate
                   ' Queues Yes before the key press so the confirmation that F6 opens is
                   ' answered. The first test reads that confirmation back from glstMsg(0).
                   subMsg(DialogResult.Yes)
                   frm.CntFP.cntFkey_Down_Chk(6)
                   ' Pumps messages so the work started by F6 completes before act inspects the
                   ' form.
                   subPump(50)
                   act(frm)
               End Sub, strSetting)
    End Sub

    <Fact>
    Public Sub 全明細の新売価を値引率で設定する()
        ' At 15% off the list price, apple goes from 1000 to 850 and pen from 100 to 85. The sheet
        ' cell and the gudtMeisai record must agree.
        subF6("15.00", Sub(frm)
                           Assert.Contains("全ての新売価を [ 定価 ] の １５．００ %引  に設定します。", glstMsg(0))
                           Assert.Equal(850D, CDec(frm.mrsMEISAI(0, "NEW_UKIN").Value))
                           Assert.Equal(850D, gudtMeisai(1).decUKIN)
                           Assert.Equal(85D, gudtMeisai(2).decUKIN)
                       End Sub)
    End Sub

    ''' <summary>
    ''' Apple's 1000 at 12.35% is 123.5 off. The default setting cuts this to 123, giving 877.
    ''' Setting 1 rounds 123.5 up to 124, giving 876, and 12.34% (123.4) down to 123, giving 877.
    ''' Setting 2 raises 123.1 to 124, giving 876.
    ''' </summary>
    <Fact>
    Public Sub 値引額は設定の端数処理で丸める()
        '123.5 円引：切捨て
        subF6("12.35", Sub(frm) Assert.Equal(877D, gudtMeisai(1).decUKIN))
        '四捨五入
        subF6("12.35", Sub(frm) Assert.Equal(876D, gudtMeisai(1).decUKIN), "Xml値引端数処理=1")
        subF6("12.34", Sub(frm) Assert.Equal(877D, gudtMeisai(1).decUKIN), "Xml値引端数処理=1")
        '123.1 円引：切上げ
        subF6("12.31", Sub(frm) Assert.Equal(876D, gudtMeisai(1).decUKIN), "Xml値引端数処理=2")
    End Sub

    <Fact>
    Public Sub 定価が税抜なら部門の税区分で税込にする()
        ' With tax-excluded list prices, both the column caption and the tax label change. The tax
        ' is then added per department.
        subF6("15.00", Sub(frm)
                           Assert.Equal("定価(税抜)", frm.mrsMEISAI.ColumnHeaders(4, 0).Caption)
                           Assert.EndsWith("（定価は税抜）", frm.lblTaxName.Text)
                           '850 円に消費税 10%
                           Assert.Equal(935D, gudtMeisai(1).decUKIN)
                           '非課税の部門はそのまま
                           Assert.Equal(85D, gudtMeisai(2).decUKIN)
                       End Sub, "Xml定価税抜=1")
    End Sub

    <Fact>
    Public Sub 明細なしといいえと空の率と値引限度を超える率()
        ' Walks four F6 cases in one session: no rows, answer No, empty rate, and a rate over the
        ' limit.
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   ' F6 on an empty sheet only shows the message; no confirmation is queued or
                   ' needed.
                   frm.CntFP.cntFkey_Down_Chk(6)
                   Assert.Equal("登録データがありません。", fncCtl(frm.CntFP, "lblMsg").Text)
                   subInput(frm, "4900000000016")
                   subInput(frm, "80")
                   subInput(frm, "120")
                   frm.txt値引率.Text = "15.00"
                   ' Answering No leaves apple at its entered price of 120.
                   subMsg(DialogResult.No)
                   frm.CntFP.cntFkey_Down_Chk(6)
                   subPump(50)
                   Assert.Equal(120D, gudtMeisai(1).decUKIN)
                   '空の率は 0 %引
                   frm.txt値引率.Text = ""
                   ' An empty rate counts as 0% off, so apple returns to its list price of 1000.
                   subMsg(DialogResult.Yes)
                   frm.CntFP.cntFkey_Down_Chk(6)
                   subPump(50)
                   Assert.Equal(1000D, gudtMeisai(1).decUKIN)
                   '値引限度 70% を超える率はいいえで戻る
                   subMsg(DialogResult.No)
                   ' Typing 40 and moving to rbn売単価 runs the limit check. Because the queued No
                   ' rejects it, focus must stay on the rate box.
                   subType(frm.txt値引率, "40", frm.rbn売単価)
                   Assert.Contains("値引限度率（３０％） 以上です。" & vbCrLf & "        よろしいですか？", glstMsg)
                   Assert.Same(frm.txt値引率, frm.ActiveControl)
               End Sub)
    End Sub

End Class
