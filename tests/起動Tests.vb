''' <summary>
''' 起動・中止・終了（issue 2）
''' </summary>
Public Class 起動Tests

    <Fact>
    Public Sub 起動でヘッダーとFキーと店舗と特売の一覧を表示する()
        subRun(Sub(frm)
                   ' Header labels show the title, company, store 1, terminal 7 and operator 00001
                   ' 山田.
                   Assert.Equal("特売入力", fncCtl(frm.CntHP, "lblNAME0").Text)
                   Assert.Equal("テスト商事", fncCtl(frm.CntHP, "lblNAME1").Text)
                   Assert.Equal("1", fncCtl(frm.CntHP, "lblNAME4").Text)
                   Assert.Equal("7", fncCtl(frm.CntHP, "lblNAME6").Text)
                   Assert.Equal("00001", fncCtl(frm.CntHP, "lblNAME8").Text)
                   Assert.Equal("山田", fncCtl(frm.CntHP, "lblNAME9").Text)
                   Assert.Contains("終了", fncCtl(frm.CntFP, "btnF1").Text)
                   Assert.True(fncCtl(frm.CntFP, "btnF1").Enabled)
                   Assert.True(fncCtl(frm.CntFP, "btnF3").Enabled)
                   ' F12 stays disabled until a sale is entered.
                   Assert.False(fncCtl(frm.CntFP, "btnF12").Enabled)
                   '画面定義どおりの項目
                   Assert.Equal("店舗ｺｰﾄﾞ*:", frm.lblTenpoCD.Text)
                   Assert.Equal(1, frm.txtTOKUBAI.TabIndex)
                   Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txtSDate_From.Text)
                   Assert.Equal("23:59", frm.txtSTIME_To.Text)
                   '店舗・特売の一覧
                   Assert.Equal(3, frm.cboTenpo.Items.Count)
                   Assert.Equal("本店", frm.lblTenpoNM.Text)
                   ' Of the two sale rows inserted by strSQL, only "夏の特売" is listed.
                   Assert.Equal(1, frm.cboTOKUBAI.Items.Count)
                   Assert.Contains("夏の特売", frm.cboTOKUBAI.Items(0).ToString)
                   'Shift を押す間は拡張キー
                   subKey(frm, Keys.ShiftKey, blnUp:=False)
                   Assert.Contains("担当者", fncCtl(frm.CntFP, "btnF1").Text)
                   Assert.True(fncCtl(frm.CntFP, "btnF5").Enabled)
                   subKeyUp(frm, Keys.ShiftKey)
                   Assert.Contains("終了", fncCtl(frm.CntFP, "btnF1").Text)
               End Sub, strSQL:="INSERT INTO TOKNM VALUES (1, 1, 5, '夏の特売', 20260701, 20260731, 90000, 180000), (1, 2, 6, '他店', 20260701, 20260731, 0, 0);")
    End Sub

    <Fact>
    Public Sub Handy設定が無くても警告して起動する()
        Dim strFile As String = IO.Path.Combine(gstrDir, "INI", "Handy_B.xml")
        Dim bytData() As Byte = IO.File.ReadAllBytes(strFile)
        ' The file is removed for the run and written back from the saved bytes in Finally, so it
        ' returns even when an assertion fails.
        IO.File.Delete(strFile)
        Try
            subRun(Sub(frm)
                       ' A missing Handy_B.xml only gives a warning; the form still opens and
                       ' loads the store.
                       Assert.Contains(glstMsg, Function(s) s.Contains("Handy_B.xmlが無いか"))
                       Assert.True(frm.Visible)
                       Assert.Equal("本店", frm.lblTenpoNM.Text)
                   End Sub)
        Finally
            IO.File.WriteAllBytes(strFile, bytData)
        End Try
    End Sub

    <Fact>
    Public Sub F3中止で画面を初期状態に戻す()
        subRun(Sub(frm)
                   ' Types a name and moves to the date before F3, so the reset covers values that
                   ' were committed as well as typed.
                   subType(frm.txtTOKUBAI_NM, "途中の名称", frm.txtSDate_From)
                   frm.txtTOKUBAI.Text = "12"
                   frm.CntFP.cntFkey_Down_Chk(3)
                   subPump(100)
                   ' F3 clears the sale number, name and mode, resets the store to 1 and puts
                   ' focus on the sale number.
                   Assert.Equal("", frm.txtTOKUBAI.Text)
                   Assert.Equal("", frm.txtTOKUBAI_NM.Text)
                   Assert.Equal("1", frm.txtTenpo.Text)
                   Assert.Equal("", frm.lbl処理区分.Text)
                   Assert.True(frm.txtTOKUBAI.Focused)
               End Sub)
    End Sub

    <Fact>
    Public Sub F1終了で閉じて担当者を設定に書き戻す()
        subRun(Sub(frm)
                   ' F1 closes the form itself, so subRun is told not to close it.
                   frm.CntFP.cntFkey_Down_Chk(1)
                   subPump(100)
                   Assert.True(frm.IsDisposed OrElse Not frm.Visible)
               End Sub, strSetting:="Xml担当Level=0;XmlCSV_WRITE_PATHLast=C:\CSV", blnClose:=False)
        Dim xml As XElement = XElement.Load(IO.Path.Combine(gstrDir, "INI", "共通設定.xml"))
        ' After closing, the operator (1) and level (1) are written back over the level-0 setting,
        ' while the CSV path setting is kept.
        Assert.Equal("1", xml.Element("Xml担当者").Value)
        Assert.Equal("1", xml.Element("Xml担当Level").Value)
        Assert.Equal("C:\CSV", xml.Element("XmlCSV_WRITE_PATHLast").Value)
    End Sub

End Class
