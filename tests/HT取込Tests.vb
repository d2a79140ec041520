''' <summary>
''' F5 HT取込（issue 7）
''' </summary>
Public Class HT取込Tests

    ''' <summary>
    ''' Each test rewrites this file through subWriteHT, and the missing-file case deletes it, so no
    ''' handy data carries over from one test to the next.
    ''' </summary>
    Private Shared ReadOnly mstrFile As String = IO.Path.Combine(gstrDir, "Handy", "HtBaihen.dat")

    ''' <summary>
    ''' 区分1 店番4 号機2 汎用2 JAN13 数量5 日付8 時刻4 担当5 仕入先6
    ''' </summary>
    Private Shared Sub subWriteHT(ByVal ParamArray strJAN() As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(mstrFile))
        ' WriteAllLines replaces any earlier file. Each JAN becomes one fixed-width line built
        ' from the field widths in the summary: kind "1", store "0001", machine "01", general
        ' "00", the 13-character JAN, quantity "00001", then fixed date and time, person "00001"
        ' and supplier "000000".
        IO.File.WriteAllLines(mstrFile, strJAN.Select(Function(s) "1000101" & "00" & s & "00001202612161200" & "00001" & "000000"))
    End Sub

    ''' <summary>
    ''' Passes no strSQL, so TOKNM stays empty and sale 12 opens in new mode. F5 is then pressed on
    ''' the function-key panel, and a 100 ms pump lets the import and its message boxes run before
    ''' act checks the result.
    ''' </summary>
    Private Shared Sub subF5(ByVal act As Action(Of frmMT0510B), Optional ByVal strSetting As String = "")
        subRun(Sub(frm)
                   subSale(frm, "12", "冬の特売")
                   frm.CntFP.cntFkey_Down_Chk(5)
                   subPump(100)
                   act(frm)
               End Sub, strSetting)
    End Sub

    <Fact>
    Public Sub ハンディーの売価変更データを明細に取込む()
        ' JANs ending 016 and 023 are seeded in SYOHN for store 1, but 092 is not. The expected
        ' result is three imported rows plus the trailing "*" entry row, which is why MaxMRows is
        ' 4. Row 1 is marked chkDelete and the not-registered message appears.
        subWriteHT("4900000000016", "4900000000092", "4900000000023")
        subF5(Sub(frm)
                  Assert.Equal(4, frm.mrsMEISAI.MaxMRows)
                  Assert.Equal("りんご", frm.mrsMEISAI(0, "JAN_NM").Value)
                  Assert.Equal(80D, CDec(frm.mrsMEISAI(0, "NEW_DKIN").Value))
                  Assert.Equal(1000D, CDec(frm.mrsMEISAI(0, "TEIKA").Value))
                  Assert.Equal(4900000000092, CLng(frm.mrsMEISAI(1, "JAN").Value))
                  Assert.True(CBool(frm.mrsMEISAI(1, "chkDelete").Value))
                  Assert.Equal("みかん", frm.mrsMEISAI(2, "JAN_NM").Value)
                  Assert.Equal("*", frm.mrsMEISAI.RowHeaders(3, 0, 0).Caption)
                  Assert.Contains("商品 未登録  のデータがありました。 確認して下さい。", glstMsg)
              End Sub)
    End Sub

    <Fact>
    Public Sub 同じ商品と読めない行とファイルなしを知らせる()
        '同じ商品は重複チェックで知らせる
        subWriteHT("4900000000016", "4900000000023", "4900000000016")
        subF5(Sub(frm) Assert.Contains("1行目と 3行目の商品コードが同じです", glstMsg))
        'JAN が数字でない
        subWriteHT("4900000000016", "49000000000AB")
        ' The 13th JAN character is not a digit, so the whole import is expected to stop with an
        ' error message.
        subF5(Sub(frm) Assert.Contains("データ取込みでエラーが発生しました。" & vbCrLf & "      処理を中止します", glstMsg))
        'ファイルなし
        IO.File.Delete(mstrFile)
        ' With no file, only the single "*" entry row is expected after F5.
        subF5(Sub(frm)
                  Assert.Contains("取込み用のハンディーデータはありません", glstMsg)
                  Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
              End Sub)
    End Sub

    <Fact>
    Public Sub 桁数が数字でない設定は起動時に警告する()
        Dim strFile As String = IO.Path.Combine(gstrDir, "INI", "Handy_B.xml")
        Dim bytData() As Byte = IO.File.ReadAllBytes(strFile)
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        ' The file is read and written as Shift_JIS so that only the JAN digit count changes, from
        ' 13 to X. The original bytes are written back in Finally, so later tests see the shipped
        ' settings even if the assertion fails.
        IO.File.WriteAllBytes(strFile, enc.GetBytes(enc.GetString(bytData).Replace("<Xml桁数_JAN>13<", "<Xml桁数_JAN>X<")))
        Try
            subRun(Sub(frm) Assert.Contains("設定ファイル Handy_B.xmlが無いか、又は 設定内容が不正です。", glstMsg))
        Finally
            IO.File.WriteAllBytes(strFile, bytData)
        End Try
    End Sub

End Class
