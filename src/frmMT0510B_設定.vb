''' <summary>
''' Lets the user edit the settings of items 2 to 8 of gudt項目Data. Load ties each item to its radio
''' button, two combo boxes and text box, and fills them from the data. Shown builds the title and
''' the F1/F3/F12 key panel, then asks for the password and closes the form on a mismatch. Keys
''' pressed on the form go to the function-key panel, whose cntFkey_Down event closes, reloads or
''' saves. The data is written back only after F12 and a Yes confirmation, and the form's
''' DialogResult tells the caller which happened.
''' </summary>
Public Class frmMT0510B_設定

#Region "変数"
    ''' <summary>
    ''' Filled in Shown with the enabled flag of each function key 1 to 24; index 0 is not set.
    ''' </summary>
    Private Fkey(24) As Boolean 'F無効キー配列

    '表示項目 radiobutton,useのcombobox、初期のcombobox、実行後のtextbox
    Private mrbn(8) As RadioButton      'フォーカスのラジオボタン
    Private mcboUse(8) As ComboBox      '使用区分のコンボボックス
    Private mcboInit(8) As ComboBox     '初期化区分のコンボボックス
    Private mtxtValue(8) As TextBox     '変更後のテキスト

    'ファンクションキー定数
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F実行 As Integer = 12

#End Region


#Region "フォームロード"
    ''' <summary>
    ''' The arrays must be filled before subLoad設定, which reads them through the item index.
    ''' </summary>
    Private Sub frmMT0510_設定_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '処理項目に対して、それぞれのコントロールを関連付ける
        mrbn(2) = Me.rbn3
        mrbn(3) = Me.rbn4
        mrbn(4) = Me.rbn5
        mrbn(5) = Me.rbn6
        mrbn(6) = Me.rbn7
        mrbn(7) = Me.rbn8
        mrbn(8) = Me.rbn9

        mcboUse(2) = Me.cboUse3
        mcboUse(3) = Me.cboUse4
        mcboUse(4) = Me.cboUse5
        mcboUse(5) = Me.cboUse6
        mcboUse(6) = Me.cboUse7
        mcboUse(7) = Me.cboUse8
        mcboUse(8) = Me.cboUse9

        mcboInit(2) = Me.cboInit3
        mcboInit(3) = Me.cboInit4
        mcboInit(4) = Me.cboInit5
        mcboInit(5) = Me.cboInit6
        mcboInit(6) = Me.cboInit7
        mcboInit(7) = Me.cboInit8
        mcboInit(8) = Me.cboInit9

        mtxtValue(2) = Me.txtValue3
        mtxtValue(3) = Me.txtValue4
        mtxtValue(4) = Me.txtValue5
        mtxtValue(5) = Me.txtValue6
        mtxtValue(6) = Me.txtValue7
        mtxtValue(7) = Me.txtValue8
        mtxtValue(8) = Me.txtValue9

        With Me
            .MaximizeBox = False
            .MinimizeBox = False

            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .KeyPreview = True
        End With

        subLoad設定()
    End Sub
#End Region

#Region "フォーム表示時"

    ''' <summary>
    ''' The password check runs last, after the title and key panel are set up.
    ''' </summary>
    Private Sub frmMT0510_設定_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'ヘッダーメッセージの設定
        'フォームの初期化
        Me.CntHP.mcntHP_Init()
        Me.CntFP.mcntFP_Init()

        '画面に表示されるタイトルを設定する
        CntHP.mcntHP_NAME(0) = gudt項目Data(0).strName & " メンテナンス"
        CntHP.mcntHP_Disp()

        'ファンクションキーの表示設定
        Me.CntFP.mcntFPintF_FUNC(0) = True
        Me.CntFP.mcntFPintF_FUNC(F終了) = True

        Me.CntFP.mcntFPstrL_NAME(F終了) = "F1"
        Me.CntFP.mcntFPstrB_NAME(F終了) = "終了"
        Me.CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = Color.Black

        Me.CntFP.mcntFPintF_FUNC(F中止) = True
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F3"
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = Color.Red

        Me.CntFP.mcntFPintF_FUNC(F実行) = True
        Me.CntFP.mcntFPstrL_NAME(F実行) = "F12"
        Me.CntFP.mcntFPstrB_NAME(F実行) = "実行"
        Me.CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        Me.CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        Dim i As Integer

        ' Runs after F1, F3 and F12 are enabled, so the saved flags include them.
        For i = 1 To 24
            'F無効キー保存
            Me.Fkey(i) = Me.CntFP.mcntFPintF_FUNC(i)
        Next 'i

        Me.CntFP.cntsubFP_Disp(E初期化)

        sub処理開始()

    End Sub
#End Region

#Region "キー制御"
    Private Sub frmMT0510_設定_KeyDown(ByVal sender As System.Object, _
                                          ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' F1 to F12 are consecutive key codes, so F1 gives 1 and F12 gives 12.
            Me.CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If

    End Sub

    Private Sub frmMT0510_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        Select Case e.KeyCode

            Case Else
                '処理なし
        End Select

    End Sub
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Select Case e
            Case F終了
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()

            Case F中止
                ' Data is written only on F12, so reloading from gudt項目Data throws away any edits
                ' on screen.
                Call subLoad設定()

            Case F実行
                ' The form closes either way, and the caller gets Yes only when the settings were
                ' saved.
                If fnc設定実行() Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    '閉じる
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                End If
                Me.Close()

            Case Else
                '処理なし

        End Select

    End Sub
#End Region

#Region "処理開始"
    Private Sub sub処理開始()
        gobjPassWord.ShowDialog()
        ' A wrong password closes the form before any setting can be changed.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            Dim strMsg As String

            strMsg = "パスワードが違います。処理を終了します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
        End If
    End Sub
#End Region

#Region "設定処理"

    Private Sub subLoad設定()
        Dim i As Integer

        ' Items 0 and 1 are not edited here; item 0 only supplies the title.
        For i = 2 To 8
            Call subSetComboBox(mcboUse(i), gudt項目Data(i).intLevel)
            Call subSetComboBox(mcboInit(i), gudt項目Data(i).intInit)

            Select Case i
                Case 2
                    ' Item 2 shows the store value rather than its saved strNewSet, but F12 still
                    ' writes the text into strNewSet.
                    mtxtValue(i).Text = CStr(gintIni店舗)
                Case Else
                    mtxtValue(i).Text = gudt項目Data(i).strNewSet

            End Select


            ' An item without focus set is cleared, so after F3 no earlier check remains. If
            ' several items have intFocus above zero, the last one in the loop stays checked.
            If gudt項目Data(i).intFocus > 0 Then
                mrbn(i).Checked = True
            Else
                mrbn(i).Checked = False
            End If
        Next i

    End Sub

    Private Sub subSetComboBox(ByVal cmb As ComboBox, ByVal intValue As Integer)
        ' Only zero selects しない; any other stored value, such as 2, selects する.
        If intValue = 0 Then
            'しない(1)とする
            cmb.SelectedIndex = 1
        Else
            'する(0)とする
            cmb.SelectedIndex = 0
        End If
    End Sub

    Private Function fnc設定実行() As Boolean
        Dim i As Integer

        Dim strMsg As String
        'メッセージ表示処理（設定を更新するか？ＹＥＳ＝はい　ＮＯ＝いいえ）
        strMsg = ""

        strMsg = "この設定に更新してもよろしいですか？　"

        '「いいえ」の場合、更新せず処理を終了する
        If System.Windows.Forms.DialogResult.Yes <> _
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
            Return False
        End If

        For i = 2 To 8
            With gudt項目Data(i)
                'コンボボックスの結果を保存
                'コンボボックスのインデックスは0から始まる（0がする　1がしないに対応）
                '保存値はする1　しない0のため、反転して保存する
                .intLevel = mcboUse(i).SelectedIndex Xor 1
                .intInit = mcboInit(i).SelectedIndex Xor 1
                'フォーカスのラジオボタンが選択されていれば１
                .intFocus = CInt(IIf(mrbn(i).Checked, 1, 0))
                .strNewSet = mtxtValue(i).Text              '初期値
            End With

        Next i

        Return True
    End Function

#End Region

End Class
