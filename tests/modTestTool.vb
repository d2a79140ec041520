Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通：UI スレッド、設定・DB の初期化、画面の起動、ダイアログ・メッセージへの応答
''' </summary>
Public Module modTestTool

    ''' <summary>
    ''' subExec and fncQuery use this connection string, and fncSetting writes the same string into
    ''' the settings file as XmlDB接続, so the screen and the tests work on one database.
    ''' </summary>
    Public Const C_DB As String = "Host=localhost;Port=5432;Database=mt0510b_test;Username=mt0510b;Password=mt0510b"
    Public ReadOnly gstrDir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' subTick appends the text of each message box it sees, and subReset clears the list before
    ''' each run.
    ''' </summary>
    Public glstMsg As New List(Of String)               '表示されたメッセージ
    ''' <summary>
    ''' Expected dialogs are answered in first-in, first-out order. A key of Nothing matches any
    ''' message box, and a type key matches a form of that type.
    ''' </summary>
    Private mqueAnswer As New Queue(Of KeyValuePair(Of Type, Action(Of Form)))
    Private mobjTimer As Windows.Forms.Timer
    ''' <summary>
    ''' Set when an answer action throws. subRun rethrows it after act, so a failure inside a dialog
    ''' still fails the test.
    ''' </summary>
    Private mexDialog As Exception                       'ダイアログでの失敗

    '--UI スレッド（テストはすべて同じ STA スレッドで動かす）
    Private mqueWork As New Concurrent.BlockingCollection(Of Action)
    Private mthdUI As Thread

    ''' <summary>
    ''' Every call runs its action on one background STA thread, which is created on first use and
    ''' never ends. Forms, the timer and the module fields therefore persist across tests, which is
    ''' why test parallelization is turned off for the assembly.
    ''' </summary>
    Public Sub subUI(ByVal act As Action)
        If mthdUI Is Nothing Then
            mthdUI = New Thread(Sub()
                                    For Each w As Action In mqueWork.GetConsumingEnumerable()
                                        w()
                                    Next
                                End Sub) With {.IsBackground = True}
            mthdUI.SetApartmentState(ApartmentState.STA)
            mthdUI.Start()
        End If
        Dim exErr As Exception = Nothing
        Using evt As New ManualResetEventSlim
            mqueWork.Add(Sub()
                             Try
                                 act()
                             Catch ex As Exception
                                 exErr = ex
                             Finally
                                 evt.Set()
                             End Try
                         End Sub)
            ' Blocks the calling test thread until the UI thread has run the action, whether the
            ' action succeeded or threw.
            evt.Wait()
        End Using
        ' The failure is thrown again on the test thread, with the UI-thread exception kept as the
        ' inner exception.
        If exErr IsNot Nothing Then Throw New Exception(exErr.Message, exErr)
    End Sub

    ''' <summary>
    ''' 設定・画面定義・DB を初期状態にして画面を開き、act の後で閉じる
    ''' </summary>
    Public Sub subRun(ByVal act As Action(Of frmMT0510B), Optional ByVal strSetting As String = "",
                      Optional ByVal strSQL As String = "", Optional ByVal blnClose As Boolean = True,
                      Optional ByVal actOpen As Action = Nothing)
        ' The database and settings are reset before strSQL, so strSQL adds rows on top of the
        ' seed data.
        subReset(strSetting)
        If strSQL <> "" Then subExec(strSQL)
        subUI(Sub()
                  ' The timer is created once on the UI thread and never stopped. Being a Forms
                  ' timer, it ticks only while messages are pumped, for example inside subPump or
                  ' a modal dialog's loop.
                  If mobjTimer Is Nothing Then
                      mobjTimer = New Windows.Forms.Timer With {.Interval = 150}
                      AddHandler mobjTimer.Tick, AddressOf subTick
                      mobjTimer.Start()
                  End If
                  If actOpen IsNot Nothing Then actOpen()
                  Dim frm As New frmMT0510B(New clsCommDB.mclsCommDB)
                  Try
                      frm.Show()
                      ' The 800 ms pump lets the screen finish loading, and any startup message
                      ' boxes are recorded before act runs.
                      subPump(800)
                      act(frm)
                      If mexDialog IsNot Nothing Then Throw mexDialog
                  Finally
                      mexDialog = Nothing
                      ' With blnClose False the form stays open, so the caller can go on using it.
                      If blnClose AndAlso Not frm.IsDisposed Then frm.Close()
                      ' Unused answers are dropped so they cannot match a dialog in the next test.
                      mqueAnswer.Clear()
                      subPump(100)
                  End Try
              End Sub)
    End Sub

    Public Sub subReset(ByVal strSetting As String)
        glstMsg.Clear()
        mqueAnswer.Clear()
        '画面定義を出荷時に戻す
        IO.File.Copy(IO.Path.Combine(gstrDir, "出荷時", "MT0510_特売入力.xml"), IO.Path.Combine(gstrDir, "INI", "MT0510_特売入力.xml"), True)
        IO.File.WriteAllText(IO.Path.Combine(gstrDir, "INI", "共通設定.xml"), fncSetting(strSetting))
        ' The schema script runs first, then the seed rows. Product 4900000000047 has a nonzero
        ' DELDATE, so tests expect it to read as not registered. TENPO has stores 1 to 3 only, so
        ' store 9 is unknown.
        subExec(IO.File.ReadAllText(IO.Path.Combine(gstrDir, "MT0510B.sql")) & "
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '港店');
INSERT INTO TANTO VALUES (1, 1, '山田', 0, 1), (1, 2, '佐藤', 1234, 5);
INSERT INTO BUMON VALUES (1, 10, '食品', 0), (1, 20, '雑貨', 2);
INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, BUMON, URITAX, DKIN, UKIN, DKINS, UKINS, TEIKA, MIX, DELDATE) VALUES
 (1, 1, 4900000000016, 'りんご', 10, 9, 80, 120, 80, 120, 1000, 0, 0),
 (1, 1, 4900000000023, 'みかん', 10, 0, 85, 128, 85, 128, 200, 0, 0),
 (1, 1, 4900000000030, 'ペン', 20, 9, 50, 100, 50, 100, 100, 0, 0),
 (1, 1, 4900000000047, '廃番', 10, 9, 10, 20, 10, 20, 30, 0, 20260101);")
    End Sub

    ''' <summary>
    ''' 共通設定（"Xml項目=値;…" で上書き）
    ''' </summary>
    Private Function fncSetting(ByVal strSetting As String) As String
        Dim dic As New Dictionary(Of String, String) From {
            {"XmlDB接続", C_DB}, {"Xml会社", "1"}, {"Xml会社名", "テスト商事"}, {"Xml店舗", "1"}, {"Xml処理店舗", "99999"},
            {"Xml端末", "7"}, {"Xml担当者", "1"}, {"Xml担当Level", "0"}, {"XmlCSV_WRITE_PATHLast", ""},
            {"XmlSuperPassWord", "9999"}, {"Xml値引限度", "70"}, {"Xml値引端数処理", "0"}, {"Xml端数処理", "0"},
            {"Xml定価税抜", "0"}, {"Xml消費税率", "10"}, {"Xml商品店舗Lock", "1"}, {"Xml特売対象外追加", "1"}}
        ' Each "key=value" piece overrides a default, and a later duplicate key wins. The key is
        ' the text before the first "=" and the value is everything after it. Pieces with no "=",
        ' such as those from an empty strSetting, are ignored. For example, "Xml値引限度=50;x" gives a
        ' discount limit of 50 and skips "x".
        For Each strKV As String In strSetting.Split(";"c)
            If strKV.Contains("=") Then dic(strKV.Split("="c)(0)) = strKV.Substring(strKV.IndexOf("="c) + 1)
        Next
        ' Builds one XmlIni root with a child element per key, in dictionary order.
        Dim xml As New Xml.Linq.XElement("XmlIni")
        For Each kv In dic
            xml.Add(New Xml.Linq.XElement(kv.Key, kv.Value))
        Next
        Return xml.ToString()
    End Function

    Public Sub subExec(ByVal strSQL As String)
        ' Opens a new connection for each call. The whole string runs as one command, so a script
        ' of several statements runs at once.
        Using cnn As New Npgsql.NpgsqlConnection(C_DB)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function fncQuery(ByVal strSQL As String) As DataTable
        Dim dtb As New DataTable
        Using cnn As New Npgsql.NpgsqlConnection(C_DB)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                ' Loads every row of the result into the returned table.
                dtb.Load(cmd.ExecuteReader())
            End Using
        End Using
        Return dtb
    End Function

    Public Sub subPump(ByVal intMs As Integer)
        ' Runs DoEvents at least once, then again every 10 ms until the wall-clock deadline
        ' passes. Timer ticks and BeginInvoke callbacks run only during this loop while test code
        ' holds the UI thread.
        Dim dte As Date = Now.AddMilliseconds(intMs)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < dte
    End Sub

    '--ダイアログ・メッセージへの応答（開いた順に応える。予定外のものは閉じる）

    ''' <summary>
    ''' 次のメッセージボックスに answer で応える
    ''' </summary>
    Public Sub subMsg(ByVal answer As DialogResult)
        ' The action only sets DialogResult, which closes the modal message box with that answer.
        mqueAnswer.Enqueue(New KeyValuePair(Of Type, Action(Of Form))(Nothing, Sub(frm) frm.DialogResult = answer))
    End Sub

    ''' <summary>
    ''' 次に開く T の画面で act を行う
    ''' </summary>
    Public Sub subOnDialog(Of T As Form)(ByVal act As Action(Of T))
        mqueAnswer.Enqueue(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(frm) act(CType(frm, T))))
    End Sub

    Private Sub subTick(sender As Object, e As EventArgs)
        Dim frm As Form = Nothing
        ' Iterates a copy of OpenForms because forms may close while the loop runs. The last
        ' visible modal form found is the one handled.
        For Each f As Form In New ArrayList(Application.OpenForms)
            If f.Visible AndAlso f.Modal Then frm = f
        Next
        If frm Is Nothing Then Exit Sub
        ' Message boxes are recognised by the runtime's type name, and their text is read from its
        ' private msgbox_text field by reflection.
        Dim blnMsg As Boolean = (frm.GetType().Name = "MessageBoxForm")
        If blnMsg Then
            glstMsg.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
        End If
        ' Only the head of the queue is checked. If it does not match this form, nothing is
        ' dequeued, so answers must be queued in the order the dialogs will open.
        If mqueAnswer.Count > 0 AndAlso If(mqueAnswer.Peek().Key Is Nothing, blnMsg, mqueAnswer.Peek().Key.IsInstanceOfType(frm)) Then
            '応答の中で開くダイアログにも応えられるよう、タイマーの外で行う
            Dim act As Action(Of Form) = mqueAnswer.Dequeue().Value
            frm.BeginInvoke(New Action(Sub()
                                           Try
                                               act(frm)
                                           Catch ex As Exception
                                               mexDialog = ex
                                               ' Closing the dialog after a failed answer keeps the
                                               ' test from waiting on it. The stored exception is
                                               ' thrown later by subRun.
                                               frm.Close()
                                           End Try
                                       End Sub))
        ElseIf blnMsg Then
            ' A message box that was not planned for is confirmed with OK so the screen can
            ' continue.
            frm.DialogResult = DialogResult.OK
        Else
            ' Any other unplanned modal form is logged and closed.
            glstMsg.Add("予定外の画面: " & frm.GetType().Name)
            frm.Close()
        End If
    End Sub

    ''' <summary>
    ''' 特売番号・名称を入れ終了時刻で Enter（新規なら "*" 行、既存なら明細を表示）
    ''' </summary>
    Public Sub subSale(ByVal frm As frmMT0510B, ByVal strCD As String, Optional ByVal strNM As String = "")
        ' Moving focus from the code box to the name box fires the screen's validation, which
        ' loads the name and period for an existing sale. Enter on the end time then starts new or
        ' change mode.
        subType(frm.txtTOKUBAI, strCD, frm.txtTOKUBAI_NM)
        If strNM <> "" Then subType(frm.txtTOKUBAI_NM, strNM, frm.txtSTIME_To)
        frm.txtSTIME_To.Focus()
        subKey(frm.txtSTIME_To, Keys.Enter)
    End Sub

    ''' <summary>
    ''' 明細のアクティブセルに入力して Return（次の入力セルへ）
    ''' </summary>
    Public Sub subInput(ByVal frm As frmMT0510B, ByVal strText As String)
        frm.mrsMEISAI.ActiveCell.Text = strText
        ' Moving to the next input cell commits the typed text, so the grid's own end-of-edit
        ' checks run.
        frm.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.NextInputCell)
        subPump(50)
    End Sub

    ''' <summary>
    ''' 明細のセルをクリック
    ''' </summary>
    Public Sub subClick(ByVal frm As frmMT0510B, ByVal intRow As Integer, ByVal intCol As Integer)
        ' Calls the protected DataGridView.OnCellMouseClick directly with a left click at offset
        ' 5,5 inside the cell. The arguments are column first, then row.
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.mrsMEISAI,
            {New DataGridViewCellMouseEventArgs(intCol, intRow, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
        subPump(50)
    End Sub

    '--キー操作

    ''' <summary>
    ''' 画面内のコントロールを名前で探す（パネルのボタン・ラベル）
    ''' </summary>
    Public Function fncCtl(ByVal ctlParent As Control, ByVal strName As String) As Control
        ' Searches all descendants and returns the first match. A name that is not found throws an
        ' index error instead of returning Nothing.
        Return ctlParent.Controls.Find(strName, True)(0)
    End Function

    ''' <summary>
    ''' コントロールにキーを押す（blnUp = False は押したまま）
    ''' </summary>
    Public Sub subKey(ByVal ctl As Control, ByVal key As Keys, Optional ByVal blnUp As Boolean = True)
        ' Calling the protected OnKeyDown raises only that control's KeyDown. It skips PreProcess,
        ' ProcessCmdKey and any key preview, for which subKeyMsg exists.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(key)})
        If blnUp Then subKeyUp(ctl, key)
        subPump(50)
    End Sub

    ''' <summary>
    ''' 実際のキー入力と同じ道筋でキーを押す（Mono のメッセージループと同じく PreProcess、残ればコントロールのウィンドウへ）
    ''' </summary>
    Public Sub subKeyMsg(ByVal ctl As Control, ByVal key As Keys)
        Dim msg As Message = Message.Create(ctl.Handle, &H100, New IntPtr(key), IntPtr.Zero)     'WM_KEYDOWN
        ' The message goes to WndProc only when PreProcessControlMessage reports it as not
        ' processed, so command and dialog keys are not handled twice.
        If ctl.PreProcessControlMessage(msg) <> PreProcessControlState.MessageProcessed Then
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {msg})
        End If
        subPump(50)
    End Sub

    Public Sub subKeyUp(ByVal ctl As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' 入力してフォーカスを次へ（検証が走る）
    ''' </summary>
    Public Sub subType(ByVal ctl As Control, ByVal strText As String, ByVal ctlNext As Control)
        ' Focus is set before Text changes, and moving focus to ctlNext afterwards fires the
        ' Validating and Validated events of ctl.
        ctl.Focus()
        ctl.Text = strText
        ctlNext.Focus()
        subPump(50)
    End Sub

End Module
