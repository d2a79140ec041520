' Imports handheld-terminal price-change records into the detail grid and prepares the header
' panel, function-key panel, grid and input fields of the form. On import, the data file is
' checked for, then parsed as fixed-width records, each record is looked up as a product, and the
' results are stored from index 1 in gudtMeisai and gudtEtc before the grid is redrawn. At setup,
' the XML screen definition is deserialized into mXml画面定義 and split into gudt項目Data slots 2 to 8,
' and those slots then drive which labels and text boxes are visible and their tab order. The key
' and validation handlers on the header fields query TOKBI/STOKBI and switch the form into new or
' change mode from the returned count.
Imports System.IO
Imports GrapeCity.Win.ElTabelle
Imports System.Text

Partial Public Class frmMT0510B
    Inherits System.Windows.Forms.Form

#Region "　初期設定XMLファイル(暗号化)"

#End Region

#Region "ファンクションキー設定値"

    '-----------------------------------------------------------
    'ファンクションキーに対応するメソッドコール用定数
    '-----------------------------------------------------------
    '----- '10' 以上用 -----

#End Region

#Region " Form 内 変数"

#End Region

#Region "各コントロール初期設定用変数  コントロール関連"

    'コントロール格納配列

    '     コントロール内容定義xml項目定義格納変数

#End Region

#Region "grid"

#End Region


#Region "HTデータ 取込"

    ''' <summary>
    ''' Reads the fixed file Handy\HtBaihen.dat under the startup folder. A result of zero or more
    ''' counts as success, so a file with no usable records still goes down the display path. Only a
    ''' negative result produces the error dialog.
    ''' </summary>
    Private Sub subReadHTdata()
        Dim strFilename As String
        Dim strMSG As String = ""

        strFilename = Application.StartupPath & "\Handy\HtBaihen.dat"

        If My.Computer.FileSystem.FileExists(strFilename) Then
            Dim intSTcnt As Integer
            intSTcnt = fncToMrsfromHT(strFilename)
            If 0 <= intSTcnt Then
                ' Captions the current last row header with the row count. For example, with 5
                ' rows the header at index 4 reads "5".
                mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = mrsMEISAI.MaxMRows.ToString
                ' Passes the number of records stored from index 1 onward to the grid display
                ' routine.
                sub表示MrsGrid(intSTcnt, 1)
                fncCheck_RedundantJan(-1)   '重複チェック

                mrsMEISAI.Focus()
                ' Leaves the cursor on the NEW_DKIN column of the last row, so the operator can
                ' carry on from the end of the imported data.
                mrsMEISAI.ActiveCellKey = "NEW_DKIN"
                mrsMEISAI.KeyAction(MKeyAction.SelectLastRow)
                mrsMEISAI.KeyAction(MKeyAction.SelectLastColumn)
            Else
                strMSG = "データ取込みでエラーが発生しました。" & vbCrLf & _
                "      処理を中止します"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            'フォルダが存在しない場合の処理、メッセージ
            strMSG = "取込み用のハンディーデータはありません"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

#End Region

#Region "HTデータを表形式へ  取込"
    ''' <summary>
    ''' Returns the number of records stored in gudtMeisai and gudtEtc. JANs that are already
    ''' registered are skipped and not counted. Any exception on any record returns -1 and stops
    ''' reading at that record.
    ''' </summary>
    Private Function fncToMrsfromHT(ByVal strFileName As String) As Integer
        Dim strMsg As String = ""
        Dim intCount As Integer = 0

#Region "　Variables"

        Dim blnExit_Chk As Boolean
        ' Collects every JAN rejected as already entered. Only the first one is named in the final
        ' message.
        Dim arrList_Same As List(Of Long)

#End Region

        arrList_Same = New List(Of Long)

        ' Shows a progress message on the function panel while the file is read. It is cleared
        ' again after the Using block.
        CntFP.mcntFPstrMsg = "ハンディーの売価変更データを取込み中・・・"
        CntFP.cntsubFP_Disp(E表示)
        CntFP.Refresh()

        'リターン値初期化
        fncToMrsfromHT = 0

        ' The Using block closes the file even when the loop is left early by Exit While.
        Using MyFile As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName)
            MyFile.TextFieldType = FileIO.FieldType.FixedWidth
            MyFile.TrimWhiteSpace = False

            With MyFile
                ' Splits each line into ten fixed-width fields, with widths taken from the ini
                ' settings. This method reads only field 1 (store) and field 4 (JAN).
                .SetFieldWidths(gudtMyIni.Xml桁数_区分, gudtMyIni.Xml桁数_店番, gudtMyIni.Xml桁数_号機,
                                gudtMyIni.Xml桁数_汎用, gudtMyIni.Xml桁数_JAN, gudtMyIni.Xml桁数_数量,
                                gudtMyIni.Xml桁数_日付, gudtMyIni.Xml桁数_時刻, gudtMyIni.Xml桁数_担当,
                                gudtMyIni.Xml桁数_仕入先)

                ' Resets both arrays to 21 slots (0 to 20). intCount is incremented before its
                ' first use, so slot 0 is never filled and records start at index 1.
                ReDim gudtMeisai(20)
                ReDim gudtEtc(20)

                ' The product and department objects are cut back to a single element. Element 0
                ' acts as both the lookup key and the lookup result.
                ReDim gobjSYOHN.mudtSYOHN(0)
                ReDim gobjBumon.mudtBUMON(0)

                While Not .EndOfData

                    Try
                        ' ReadFields throws if a line does not fit the widths. A non-numeric JAN
                        ' or store makes CLng or CInt throw. Both cases land in the Catch below.
                        Dim strCsvArray As String() = .ReadFields()

                        'すでに登録されたものと同じJANがあった場合、それをはじく
                        If fncCheck_SameJan(CLng(strCsvArray(4))) Then
                            ' The duplicate JAN is skipped before intCount advances, so it takes
                            ' no slot. For example, with three lines where the second is a
                            ' duplicate, slots 1 and 2 are filled and 2 is returned.
                            arrList_Same.Add(CLng(strCsvArray(4)))
                            Continue While
                        End If

                        intCount += 1

                        ' Grows both arrays once intCount reaches their length. At intCount 21 the
                        ' length is 21, so they grow to upper bound 41 (length 42). The next
                        ' growth happens at intCount 42.
                        If gudtMeisai.Length <= intCount Then
                            ReDim Preserve gudtMeisai(20 + intCount)
                            ReDim Preserve gudtEtc(20 + intCount)
                        End If

                        With gobjSYOHN
                            '取得情報を設定
                            .mudtSYOHN(0).mintKAISYA = gintIni会社
                            ' The lookup key is the company from the ini settings plus the store
                            ' and JAN from this record.
                            .mudtSYOHN(0).mintTENPO = CInt(strCsvArray(1))
                            .mudtSYOHN(0).mlngCD = CLng(strCsvArray(4))
                            '商品情報取得
                            blnExit_Chk = gobjSYOHN.fnc商品_get()
                            '商品マスタに無い場合は削除
                            If blnExit_Chk = False Or 0 < gobjSYOHN.mudtSYOHN(0).mintDELDATE Then
                                ' If the product is not found or has a positive deletion date, the
                                ' row is still stored but flagged with intchkDelete = 1. The
                                ' unregistered-product text is queued for the final dialog.
                                strMsg = gstrMsg商品未登録
                                gudtMeisai(intCount).intchkDelete = 1
                            End If

                            'gudtMeisai へ転記
                            gudtMeisai(intCount).lngJAN = .mudtSYOHN(0).mlngCD
                            ' The detail price is seeded from the product's DKINS value. The full
                            ' set of product prices is kept in gudtEtc for later comparison.
                            gudtMeisai(intCount).decDKIN = .mudtSYOHN(0).mdecDKINS

                            'gudtEtc へ転記
                            With gudtEtc(intCount)
                                ' These values are copied whatever the outcome of the product
                                ' lookup.
                                .strJAN_NM = gobjSYOHN.mudtSYOHN(0).mstrNM
                                .intBumon = gobjSYOHN.mudtSYOHN(0).mintBUMON
                                .intTax = gobjSYOHN.mudtSYOHN(0).mintURITAX
                                .decDKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
                                .decUKIN_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
                                .decDKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecDKINS
                                .decUKINS_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecUKINS
                                .decTEIKA_SYOHN = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                            End With
                        End With

                    Catch ex As Exception
                        ' A single failing record turns the whole result into -1. The caller then
                        ' shows the import error dialog.
                        intCount = -1
                        Exit While
                    End Try

                End While
            End With
        End Using

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(E表示)

        If arrList_Same.Count > 0 Then
            ' The first rejected JAN is named, for example "…がありました。 4901234567890  等。". This
            ' assignment replaces any unregistered-product text set earlier, so only the duplicate
            ' notice is shown when both occur.
            strMsg = "既に入力されている" & mXml画面定義.XmlSYOHN &
            "がありました。 " & arrList_Same(0).ToString & "  等。" & vbCrLf &
            "これらは追加登録されません。" & vbCrLf
        End If


        ' Whatever notice is pending is shown once, in a single dialog, after all records have
        ' been read.
        If strMsg <> "" Then
            strMsg = strMsg & "  のデータがありました。 確認して下さい。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        fncToMrsfromHT = intCount
    End Function

#End Region

#Region "Initial Set 用Sub"

#Region " subINIT_HeadPanel      :HeaderDis設定処理"

    '***************************************************************************
    '* sub名      :   subINIT_HeadPanel
    '*
    '* 機能       :   HeaderDisの設定(cntHeaderDsp)
    '*
    '* 備考       :   Form_Load内で使用
    '*
    '***************************************************************************
    Private Sub subInit_HeadPanel()
        ' Fills header panel slots 0 to 8 with alternating captions and values: title, program
        ' name, version, then store, terminal and staff, each as a label followed by its ini
        ' value.
        With CntHP
            'ヘッダーパネル設定
            .mcntHP_Init()

            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER
            .mcntHP_NAME(3) = mXml画面定義.XmlTENPO & "番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = mXml画面定義.XmlTANTO & ":"
            .mcntHP_NAME(8) = glngIni担当者.ToString

        End With

        'Form共通設定
        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets the form see function keys before the focused control handles them.
            .KeyPreview = True
            ' Builds the window caption from the header title with spaces removed. For example,
            ' the title "売価 変更" gives "MT0510B 売価変更".
            .Text = "MT0510B " & Replace(.CntHP.mcntHP_NAME(0), " ", "")

            '処理区分ラベルの枠線消し
            .lbl処理区分.BorderStyle = BorderStyle.None
        End With

        'コントロール個別設定
        With Me
            ' Each header text box carries its KeyCtrl identifier in Tag, so shared handlers can
            ' tell the fields apart.
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtTOKUBAI.Tag = KeyCtrl.特売番号
            .txtTOKUBAI_NM.Tag = KeyCtrl.特売名称
            .txtSDate_From.Tag = KeyCtrl.適用日付_From
            .txtSDate_To.Tag = KeyCtrl.適用日付_To
            .txtSTIME_From.Tag = KeyCtrl.適用時刻_From
            .txtSTIME_To.Tag = KeyCtrl.適用時刻_To

            ' Slots 2 to 8 match the gudt項目Data indices used in subXml_to_項目Data.
            mctrlKey(2) = .txtTenpo
            mctrlKey(3) = .txtTOKUBAI
            mctrlKey(4) = .txtTOKUBAI_NM
            mctrlKey(5) = .txtSDate_From
            mctrlKey(6) = .txtSDate_To
            mctrlKey(7) = .txtSTIME_From
            mctrlKey(8) = .txtSTIME_To
        End With

    End Sub

#End Region

#Region " subInit_FuncPanel      :FunctionDis設定処理"

    '***************************************************************************
    '* sub名      :   subInit_FuncPanel
    '*
    '* 機能       :   FunctionDisの設定(cntFunctionDsp)
    '*
    '* 備考       :   Form_Load内で使用
    '*
    '***************************************************************************
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)
        ' Sets the enabled flag, key label, button text and colors for each function-key slot. At
        ' startup only slot 0, F終了, F担当 and F設定 are enabled; the others start disabled and are
        ' switched on later by mode.
        Dim i As Integer

        With CntFP
            '共通初期化処理
            .mcntFP_Init()

            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(F終了) = True
            .mcntFPstrL_NAME(F終了) = "F1"
            .mcntFPstrB_NAME(F終了) = "終了"
            '以下二行必ず"弱い色"⇒".mcntFPcolBColor"
            .mcntFPcolBColor(F終了) = Color.LightCoral
            .mcntFPcolFColor(F終了) = Color.Black  '文字色

            '外部変更時は色変える　（ほぼFalseのとき）
            .mcntFPintF_FUNC(F中止) = False
            .mcntFPstrL_NAME(F中止) = "F3"
            .mcntFPstrB_NAME(F中止) = "中止"
            .mcntFPcolBColor(F中止) = Color.LightPink '背景色
            .mcntFPcolFColor(F中止) = Color.Red       '文字色

            .mcntFPintF_FUNC(F取込HT) = False
            .mcntFPstrL_NAME(F取込HT) = "F5"
            .mcntFPstrB_NAME(F取込HT) = "HT取込"
            .mcntFPcolBColor(F取込HT) = gcolBフリー    '背景色
            .mcntFPcolFColor(F取込HT) = gcolF取込HT   '文字色

            .mcntFPintF_FUNC(6) = False
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "値引"
            .mcntFPcolBColor(6) = gcolB印字     '背景色
            .mcntFPcolFColor(6) = gcolF印字          '文字色

            .mcntFPintF_FUNC(F商品選択) = False
            .mcntFPstrL_NAME(F商品選択) = "F7"
            .mcntFPstrB_NAME(F商品選択) = mXml画面定義.XmlSYOHN
            .mcntFPcolBColor(F商品選択) = Color.LightGray    '背景色
            .mcntFPcolFColor(F商品選択) = Color.Black          '文字色

            .mcntFPintF_FUNC(F対象) = False
            .mcntFPstrL_NAME(F対象) = "F9"
            .mcntFPstrB_NAME(F対象) = "全対象"
            .mcntFPcolBColor(F対象) = gcolB変更   '背景色
            .mcntFPcolFColor(F対象) = gcolF変更       '文字色

            '外部変更時は色変える
            .mcntFPintF_FUNC(F対外) = False
            .mcntFPstrL_NAME(F対外) = "F10"
            .mcntFPstrB_NAME(F対外) = "全対外"
            .mcntFPcolBColor(F対外) = gcolB削除      '背景色
            .mcntFPcolFColor(F対外) = gcolF削除          '文字色

            .mcntFPintF_FUNC(F検索) = False
            .mcntFPstrL_NAME(F検索) = "F11"
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray       '背景色
            .mcntFPcolFColor(F検索) = Color.Black          '文字色

            .mcntFPintF_FUNC(F実行) = False
            .mcntFPstrL_NAME(F実行) = "F12"
            .mcntFPstrB_NAME(F実行) = "実行"
            .mcntFPcolBColor(F実行) = Color.WhiteSmoke        '背景色
            .mcntFPcolFColor(F実行) = Color.DarkGreen          '文字色


            .mcntFPintF_FUNC(F担当) = True
            ' F担当 and F設定 reuse the F1 and F5 key labels with a trailing space, which keeps them
            ' apart from the F終了 and F取込HT labels.
            .mcntFPstrL_NAME(F担当) = "F1 "
            .mcntFPstrB_NAME(F担当) = mXml画面定義.XmlTANTO
            .mcntFPcolBColor(F担当) = Color.LightGray        '背景色
            .mcntFPcolFColor(F担当) = Color.Black          '文字色

            .mcntFPintF_FUNC(F設定) = True
            .mcntFPstrL_NAME(F設定) = "F5 "
            .mcntFPstrB_NAME(F設定) = "設定"
            .mcntFPcolBColor(F設定) = Color.LightGray       '背景色
            .mcntFPcolFColor(F設定) = Color.Black          '文字色

            .mcntFPintF_FUNC(F削消) = False
            .mcntFPstrL_NAME(F削消) = "F9"
            .mcntFPstrB_NAME(F削消) = "全削消"
            .mcntFPcolBColor(F削消) = gcolB変更     '背景色
            .mcntFPcolFColor(F削消) = gcolF変更       '文字色

            '外部変更時は色変える
            .mcntFPintF_FUNC(F削除) = False
            .mcntFPstrL_NAME(F削除) = "F10"
            .mcntFPstrB_NAME(F削除) = "全削除"
            .mcntFPcolBColor(F削除) = gcolB削除      '背景色
            .mcntFPcolFColor(F削除) = gcolF削除          '文字色

            'TAGにF_FUNC(i)の状態を記録しておく
            For i = 1 To 24
                ' Copies the enabled state of slots 1 to 24 into the caller's array. That array
                ' must have an upper bound of at least 24.
                blnFkeyUse(i) = .mcntFPintF_FUNC(i)
            Next i

        End With

    End Sub
#End Region

#Region " subSet_MrsPropaty      :MultiRowGrid事後プロパティセット処理"

    '***************************************************************************
    '* sub名      :   subSet_MrsPropaty
    '*
    '* 機能       :   MultiRowGridのプロパティを設定する
    '*
    '* 備考       :   Headerに関する設定は　frmMT0510B_MrsMEISAI_Layout　でセットする
    '*
    '***************************************************************************
    Private Sub subSet_MrsPropaty()
        Dim intwork As Integer

        With mrsMEISAI
            Dim asRowColor(1) As Color
            asRowColor(0) = Color.White
            asRowColor(1) = Color.FromArgb(192, 255, 255) '保存色
            '偶数行指定
            .AlternateMRowColor = True
            ' Rows alternate between white and the light cyan color.
            .MRowColorPattern = asRowColor

            'Return キーでの行追加 を bypass
            Dim actFlg(0) As MKeyAction
            actFlg(0) = MKeyAction.NextInputCell
            ' Enter is bound to NextInputCell, so pressing Return moves to the next input cell.
            .Shortcuts.Add(System.Windows.Forms.Keys.Return, actFlg)

            '個別セット
            '検索の bypass 
            '   https://msdn.microsoft.com/ja-jp/library/windows/forms/ms171538.aspx　参照　　"GrapeCity.Win.ElTabelle.MKeyAction Enum Member"　にて
            '   https://msdn.microsoft.com/library/bb155024(v=vs.80).aspx

            Dim intList() As Integer
            ReDim intList(0)
            intList(0) = -1
            .Shortcuts.Add(System.Windows.Forms.Keys.F4, intList)

            .KeepHighlighted = False
            .EditType = EditType.Quick
            .HighlightEditText = True
            .ExitOnArrows = True

            '-----行追加禁止-----
            .AllowUserToAddMRows = False

            '行ヘッダーの幅
            intwork = .RowHeaders.GetColumnWidth(0)
            ' Records the horizontal range of the JAN column. It starts after the row header width
            ' and ends after the width of column 0. For example, a row header of 40 and a column
            ' of 120 give a range of 40 to 160.
            mintPosX1_mrsJAN = intwork
            mintPosX2_mrsJAN = mintPosX1_mrsJAN + .ColumnHeaders(0, 0).Size.Width

            ' Column captions come from the XML definition, so renaming the product or department
            ' term in the XML changes the grid headings.
            .ColumnHeaders(0, 0).Caption = mXml画面定義.XmlSYOHN & "コード"
            .ColumnHeaders(1, 0).Caption = mXml画面定義.XmlSYOHN & "名称"
            .ColumnHeaders(2, 0).Caption = mXml画面定義.XmlBUMON

        End With

    End Sub

#End Region

#Region " XML 項目定義 読込"

    ''' <summary>
    ''' The order of steps matters: the XML must be deserialized first, then converted into
    ''' gudt項目Data, and only then applied to the controls, because each step reads what the previous
    ''' one produced.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim strGripファイル As String = gstrAPL_PATH & C_FILE_MyXML
        Dim serial As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
        Dim sr As New StreamReader(strGripファイル, System.Text.Encoding.Default)

        Try
            mXml画面定義 = CType(serial.Deserialize(sr), XmlData)
            sr.Close()

            '   項目Data 格納
            subXml_to_項目Data()

            '   各項目にセット
            sub画面項目セット処理()


        Catch ex As Exception
            ' Any failure in deserializing, converting or applying the definition closes the
            ' reader, shows a message and ends the application with End.
            sr.Close()

            Dim strMsg As String = "運用設定情報の取得エラー" & vbCrLf & _
            "プログラムを終了します"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End Try

    End Sub

#End Region

#Region " XML定義    ⇒ 項目Data変換処理"

    ''' <summary>
    ''' Slots 0 and 1 receive only a name. Slots 2 to 8 are each parsed from a comma-separated XML
    ''' string in the same slot order that sub画面項目セット処理 and mctrlKey use.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '再格納
        gudt項目Data(0).strName = mXml画面定義.XmlTitle
        gudt項目Data(1).strName = mXml画面定義.XmlMyPrinter


        Dim strData() As String

        ' For example, "店舗,1,0,3,1,0,,," gives name 店舗, level 1, init 0, tab index 3, tab stop 1
        ' and focus 0, with empty remaining fields.
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml特売番号, ",")
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml特売名称, ",")
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml適用日付_From, ",")
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml適用日付_To, ",")
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml適用時刻_From, ",")
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xml適用時刻_To, ",")
        Call sub各項目定義変換処理(strData, 8)
    End Sub

#End Region

#Region "  各項目定義変換処理"

    ''' <summary>
    ''' Expects at least nine comma-separated fields with numbers in positions 1 to 5. Too few
    ''' fields or a non-numeric value throws, and the exception is caught by subXml_画面定義_Read, which
    ''' ends the program.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .strName = strData(0)
            .intLevel = CInt(strData(1))
            .intInit = CInt(strData(2))
            .intIndex = CInt(strData(3))
            .intTabStop = CInt(strData(4))
            .intFocus = CInt(strData(5))
            .strNewSet = strData(6).Trim
            .strMemo1 = strData(7).Trim.TrimEnd
            .strMemo2 = strData(8).TrimEnd

        End With

    End Sub

#End Region

#Region "  画面項目セット処理  "

    ''' <summary>
    ''' Slot 4 has no caption label. The From and To date and time fields share one label each, so
    ''' that label's final visibility follows the later To call. If slot 5 has level 1 and slot 6
    ''' has level 0, lblSDate ends up hidden.
    ''' </summary>
    Private Sub sub画面項目セット処理()
        'ラベルセット
        With Me

            Call subSet画面項目属性(2, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            Call subSet画面項目属性(3, .lbl特売CD, .txtTOKUBAI)
            Call subSet画面項目属性(4, Nothing, .txtTOKUBAI_NM)
            Call subSet画面項目属性(5, .lblSDate, .txtSDate_From)
            Call subSet画面項目属性(6, .lblSDate, .txtSDate_To)
            Call subSet画面項目属性(7, .lblSTIME, .txtSTIME_From)
            Call subSet画面項目属性(8, .lblSTIME, .txtSTIME_To)


        End With


    End Sub

#End Region

#Region "  各画面項目属性セット処理"

    ''' <summary>
    ''' Every control is hidden first and shown again only when the slot's level is above 0. Hidden
    ''' fields keep their existing TabIndex and TabStop values.
    ''' </summary>
    Private Sub subSet画面項目属性(ByVal intI As Integer, _
                                   ByVal lbl項目名 As Label, _
                                   ByVal NnsTxt As Control, _
                                   Optional ByVal lblコメント As Label = Nothing)

        '全て非表示に
        If lbl項目名 IsNot Nothing Then lbl項目名.Visible = False
        NnsTxt.Visible = False
        If lblコメント IsNot Nothing Then lblコメント.Visible = False

        '対象の項目Dataがlevel>0　なら表示
        With Me
            With gudt項目Data(intI)
                If .intLevel > 0 Then
                    If lbl項目名 IsNot Nothing Then lbl項目名.Visible = True
                    ' TabIndex comes from the slot's index value. TabStop is True for any nonzero
                    ' tab-stop value and False for 0.
                    NnsTxt.Visible = True

                    '項目名セット
                    If lbl項目名 IsNot Nothing Then lbl項目名.Text = Trim(.strName)

                    '順番
                    NnsTxt.TabIndex = .intIndex
                    '項目Data　にて制御
                    NnsTxt.TabStop = CType(.intTabStop, Boolean)
                    If lblコメント IsNot Nothing Then lblコメント.Visible = True

                End If
            End With
        End With

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Home opens the shared master search on table 20. The search writes the name into
    ''' txtTOKUBAI_NM and returns the code, or -1 when nothing is chosen, and the 特売 display is
    ''' refreshed in either case. Enter or Tab checks for existing data only while the grid is
    ''' empty.
    ''' </summary>
    Private Sub txtTOKUBAI_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTOKUBAI.KeyDown
        Const cintMasterID As Integer = 20      '売変名称 で検索開始
        Dim lngWork As Long

        '-------------------------------------------------------
        '特売検索
        '-------------------------------------------------------
        If e.KeyCode = Keys.Home Then
            '検索処理　マスタ共通検索を呼び出し後、セットするコントロールとMasterTableIDを指定
            lngWork = fnc検索ByMasterGet(cintMasterID, txtTOKUBAI_NM)
            ' A negative return leaves the typed code unchanged.
            If lngWork > -1 Then
                txtTOKUBAI.Text = lngWork.ToString
            End If

            fncGetDsp_TOKUBAI()

        ElseIf e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
            ' A result of -1 has already shown its own error. A result of 0 changes nothing here.
            ' A positive count loads the existing slip and switches to change mode only when rows
            ' were actually read.
            If mrsMEISAI.MaxMRows = 0 Then
                'TOKBI,STOKBIに既存データあり？
                Select Case fncCheck_TOKBI_STOKBI()
                    Case -1
                        '処理は行わない

                    Case 0  '存在しない⇒　新規新規Mode

                    Case Else   '存在する　⇒　修正変更Mode
                        If fncGet_1伝票(gintReadMax) Then
                            If gintReadMax > 0 Then
                                genmMode = 処理Mode.変更
                                Call sub処理区分画面設定(genmMode)
                                Call sub表示_1伝票()
                            End If
                        End If
                End Select
                ' The cancel flag is cleared after any header check with an empty grid, whatever
                ' the check found.
                mblnChk_Cancel = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' After the store code is accepted, the store name, the 特売 display and the 特売 combo list are
    ''' refreshed in that order, all driven by the new store.
    ''' </summary>
    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.Validated
        '店名を表示
        lblTenpoNM.Text = _
            fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()

        Call fncGetDsp_TOKUBAI()

        subMF_Index_Get_TokNM(txtTenpo.Text, cboTOKUBAI)
    End Sub

    ''' <summary>
    ''' Responds only to Enter. The end time is validated first, and fcCheckHHMM returning an empty
    ''' string means the time is invalid. When the grid already has rows, focus simply moves to the
    ''' grid and the key is marked handled.
    ''' </summary>
    Private Sub txtSTIME_To_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSTIME_To.KeyDown
        Dim intI As Integer
        Dim strMsg As String = ""

        If e.KeyCode <> Keys.Enter Then
            Exit Sub
        End If

        If "" = fcCheckHHMM(txtSTIME_To.Text) Then
            strMsg = "適用終了時刻が正しくありません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If mrsMEISAI.MaxMRows > 0 Then
            mrsMEISAI.Focus()
            e.Handled = True
        Else
            'mQtyコントロールの情報をHeaderパネルから基本情報のコントロールへ転記
            If fncCheck_HeddaKeyValue() = False Then
                Exit Sub
            End If

            'TOKBI,STOKBIに既存データあり？
            intI = fncCheck_TOKBI_STOKBI()
            Select Case intI
                Case -1
                '処理は行わない

                Case 0  '存在しない⇒　新規新規Mode
                    ' New mode gives the grid one starting row marked "*". The store and 特売 inputs
                    ' are then locked so the slip key cannot change while details are entered.
                    If mrsMEISAI.MaxMRows = 0 Then
                        mrsMEISAI.MaxMRows = 1
                        mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"
                    End If

                    Me.txtTenpo.Enabled = False
                    Me.cboTenpo.Enabled = False
                    Me.txtTOKUBAI.Enabled = False
                    Me.cboTOKUBAI.Enabled = False

                    genmMode = 処理Mode.新規
                    Call sub処理区分画面設定(genmMode)
                    Call sub処理区分Fkey設定(genmMode)

                    Me.ActiveControl = mrsMEISAI

                Case Else  '存在する　⇒　修正変更Mode
                    ' The key inputs are locked before the slip is loaded, so they stay disabled
                    ' even if loading fails or returns no rows.
                    Me.txtTenpo.Enabled = False
                    Me.cboTenpo.Enabled = False
                    Me.txtTOKUBAI.Enabled = False
                    Me.cboTOKUBAI.Enabled = False

                    If fncGet_1伝票(gintReadMax) Then
                        If gintReadMax > 0 Then
                            genmMode = 処理Mode.変更
                            Call sub処理区分画面設定(genmMode)
                            Call sub表示_1伝票()
                        End If
                    End If
            End Select

        End If

    End Sub

    Private Sub txtTOKUBAI_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTOKUBAI.Validated
        ' Refreshes the 特売 display whenever the code field loses focus after validation, as well
        ' as from the Home search.
        Call fncGetDsp_TOKUBAI()
    End Sub

#Region "TOKBI,STOKBIに存在するかチェック"
    ''' <summary>
    ''' Loads company, store and 特売 code into gobjTOKBI as the lookup key and returns the record
    ''' count. A negative count shows an error and returns -1. Callers treat 0 as "new" and any
    ''' positive count as "existing".
    ''' </summary>
    Private Function fncCheck_TOKBI_STOKBI() As Integer
        Dim strMsg As String = ""
        Dim booFlag As Boolean
        Dim intI As Integer

        With gobjTOKBI
            .mintKaisya = gintIni会社
            .mintTenpo = fncCheck_CInt(txtTenpo.Text)
            .mintCd = fncCheck_CInt(txtTOKUBAI.Text)

        End With

        'データがあるか確認
        booFlag = False
        ' The count call receives False in booFlag.
        intI = gobjTOKBI.FncGetCount(booFlag)
        If intI < 0 Then
            strMsg = "特売番号のチェック エラー。"
        End If

        If strMsg <> "" Then
            'メッセージ
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return -1
        End If

        Return intI

    End Function

#End Region

End Class
