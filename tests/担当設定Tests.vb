''' <summary>
''' 担当者（Shift+F1）と運用設定（Shift+F5）（issue 8）
''' </summary>
Public Class 担当設定Tests

    ''' <summary>
    ''' Answers the master lookup dialog. It asserts the dialog was opened for master 14, selects
    ''' row intRow and presses OK.
    ''' </summary>
    Private Shared Sub subPickTanto(ByVal intRow As Integer)
        subOnDialog(Of frmMs_Get)(Sub(d)
                                      Assert.Equal(14, d.mintInMaster)
                                      d.dgvList.CurrentCell = d.dgvList.Rows(intRow).Cells(0)
                                      d.btnOK.PerformClick()
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Answers the password dialog with the given text.
    ''' </summary>
    Private Shared Sub subPassWord(ByVal strPassWord As String)
        subOnDialog(Of frmPassWord)(Sub(d)
                                        d.txtPassWord.Text = strPassWord
                                        d.btnOK.PerformClick()
                                    End Sub)
    End Sub

    <Fact>
    Public Sub 担当者を検索しパスワードの有無で切り替える()
        ' Dialog handlers are queued before the key press because the dialogs open while the key
        ' is being handled.
        subRun(Sub(frm)
                   'パスワードなし
                   subPickTanto(0)
                   ' Key 13 is Shift+F1 here and 17 is Shift+F5, the plain key number plus 12.
                   frm.CntFP.cntFkey_Down_Chk(13)
                   Assert.Equal("00001", fncCtl(frm.CntHP, "lblNAME8").Text)
                   Assert.Equal("山田", fncCtl(frm.CntHP, "lblNAME9").Text)
                   ' Row 0 is operator 00001, who has no password and gets level 1. Row 1 needs
                   ' "1234" and gives operator 2 at level 5.
                   Assert.Equal(1, gintIni担当Level)
                   'パスワードあり
                   subPickTanto(1)
                   subPassWord("1234")
                   frm.CntFP.cntFkey_Down_Chk(13)
                   Assert.Equal("00002", fncCtl(frm.CntHP, "lblNAME8").Text)
                   Assert.Equal("佐藤", fncCtl(frm.CntHP, "lblNAME9").Text)
                   Assert.Equal(5, gintIni担当Level)
                   Assert.Equal(2L, glngIni担当者)
               End Sub)
    End Sub

    <Fact>
    Public Sub 担当者のパスワード違いと未登録は検索に戻る()
        '起動時の未登録の担当者は検索から選ぶ
        subRun(Sub(frm)
                   ' The saved operator 99 is not registered, so startup opens the lookup. actOpen
                   ' picks row 0, so the session starts as 山田, code 1.
                   Assert.Equal("山田", fncCtl(frm.CntHP, "lblNAME9").Text)
                   Assert.Equal(1L, glngIni担当者)
                   'パスワード違いは再検索（取消で元のまま）
                   subPickTanto(1)
                   ' A wrong password shows the message and reopens the lookup. Cancelling it
                   ' keeps the previous operator.
                   subPassWord("1")
                   subOnDialog(Of frmMs_Get)(Sub(d) d.btnCancel.PerformClick())
                   frm.CntFP.cntFkey_Down_Chk(13)
                   Assert.Contains("パスワードが違います。担当者入力できません", glstMsg)
                   Assert.Equal(1L, glngIni担当者)
                   Assert.Equal("山田", fncCtl(frm.CntHP, "lblNAME9").Text)
               End Sub, strSetting:="Xml担当者=99", actOpen:=Sub() subPickTanto(0))
    End Sub

    <Fact>
    Public Sub 運用設定を保存して画面に反映する()
        subRun(Sub(frm)
                   ' Shift+F5 asks for the super password first; 9999 is accepted.
                   subPassWord("9999")
                   subOnDialog(Of frmMT0510B_設定)(Sub(d)
                                                       Assert.Equal(0, d.cboUse5.SelectedIndex)
                                                       'F3 は読込み直し
                                                       d.cboUse5.SelectedIndex = 1
                                                       d.CntFP.cntFkey_Down_Chk(3)
                                                       Assert.Equal(0, d.cboUse5.SelectedIndex)
                                                       '特売名称を使わない、開始時刻の初期値 08:00
                                                       d.cboUse5.SelectedIndex = 1
                                                       d.txtValue8.Text = "08:00"
                                                       ' Queues Yes for the save confirmation that F12
                                                       ' shows.
                                                       subMsg(DialogResult.Yes)
                                                       d.CntFP.cntFkey_Down_Chk(12)
                                                   End Sub)
                   frm.CntFP.cntFkey_Down_Chk(17)
                   subPump(100)
                   ' After saving, item 4 has level 0, so the sale name box is hidden, and the new
                   ' start-time default of 08:00 is applied.
                   Assert.Equal(0, gudt項目Data(4).intLevel)
                   Assert.False(frm.txtTOKUBAI_NM.Visible)
                   Assert.Equal("08:00", frm.txtSTIME_From.Text)
                   Dim xml As XElement = XElement.Load(IO.Path.Combine(gstrDir, "INI", "MT0510_特売入力.xml"))
                   ' The saved value begins with the caption and level 0000, so the setting is
                   ' checked in the file as well as on screen.
                   Assert.StartsWith("特売名称,0000,", xml.Element("Xml特売名称").Value)
                   Assert.Contains("08:00", xml.Element("Xml適用時刻_From").Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub 運用設定はスーパーパスワード違いで閉じる()
        subRun(Sub(frm)
                   ' A wrong super password closes the process with a message. Nothing changes:
                   ' the name box stays visible and item 4 stays at level 1.
                   subPassWord("1")
                   frm.CntFP.cntFkey_Down_Chk(17)
                   subPump(100)
                   Assert.Contains("パスワードが違います。処理を終了します。", glstMsg)
                   Assert.True(frm.txtTOKUBAI_NM.Visible)
                   Assert.Equal(1, gudt項目Data(4).intLevel)
               End Sub)
    End Sub

End Class
