Option Explicit On

''' <summary>
''' 共通ツール
''' </summary>
Public Module modMyTool

    ''' <summary>
    ''' 文字列の数字だけを Integer にする（区切り文字は除く、数字なしは 0）
    ''' </summary>
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        ' Values above 2147483647 throw OverflowException in CInt, for example "123456789012".
        Return CInt(fncCheck_CLng(strValue))
    End Function

    ''' <summary>
    ''' 文字列の数字だけを Long にする（区切り文字は除く、数字なしは 0）
    ''' </summary>
    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Dim strWk As String = ""
        ' Nothing is treated as an empty string, so it returns 0.
        For Each chr As Char In If(strValue, "")
            ' Only ASCII digits are kept, so a minus sign and a decimal point are dropped: "-5"
            ' gives 5 and "1.5" gives 15. Full-width digits are dropped as well.
            If chr >= "0"c AndAlso chr <= "9"c Then strWk &= chr
        Next
        If strWk = "" Then Return 0
        Return CLng(strWk)
    End Function

    ''' <summary>
    ''' CD, NM の表からコードの名称を返す（無ければ "未登録"）
    ''' </summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal intCD As Integer) As String
        If dtb IsNot Nothing Then
            For Each row As DataRow In dtb.Rows
                ' The first row whose CD matches wins. A Nothing table and no match both give
                ' "未登録".
                If CLng(row.Item("CD")) = intCD Then Return row.Item("NM").ToString
            Next
        End If
        Return "未登録"
    End Function

    ''' <summary>
    ''' JANコードチェック（数字 13 桁以内、8・13 桁はチェックデジット）
    ''' </summary>
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnMsgなし As Boolean) As Boolean
        ' Fails when the text is empty, longer than 13 characters or contains a non-digit. Lengths
        ' other than 8 and 13 pass on the digit test alone.
        Dim blnOK As Boolean = (strJAN <> "" AndAlso strJAN.Length <= 13 AndAlso
                                Text.RegularExpressions.Regex.IsMatch(strJAN, "^[0-9]+$"))
        If blnOK AndAlso (strJAN.Length = 8 OrElse strJAN.Length = 13) Then
            Dim intSum As Integer = 0
            ' Walks from the digit just left of the check digit towards the start, weighting 3, 1,
            ' 3 and so on. For "49123456": 5×3 + 4 + 3×3 + 2 + 1×3 + 9 + 4×3 = 54, and (10 − 4)
            ' Mod 10 = 6, which matches the last digit.
            For i As Integer = strJAN.Length - 2 To 0 Step -1
                '右から奇数桁は 3 倍
                intSum += CInt(strJAN.Substring(i, 1)) * If((strJAN.Length - 2 - i) Mod 2 = 0, 3, 1)
            Next
            ' The outer Mod 10 makes a sum ending in 0 require a check digit of 0 rather than 10.
            blnOK = ((10 - intSum Mod 10) Mod 10 = CInt(strJAN.Substring(strJAN.Length - 1)))
        End If
        ' The message appears only on failure and only when blnMsgなし is False; the result is
        ' returned either way.
        If Not blnOK AndAlso Not blnMsgなし Then
            MessageBox.Show("JANコードが正しくありません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return blnOK
    End Function

    ''' <summary>
    ''' カレンダーを開き、選んだ日付を yyyy/MM/dd でセットする
    ''' </summary>
    Public Sub subShowCalendar(ByVal objCtrl As Object)
        ' objCtrl must be a Control; anything else throws InvalidCastException in CType.
        Dim ctl As Control = CType(objCtrl, Control)
        Dim dte As Date
        ' Text that does not fit the exact pattern, such as an empty box or a single-digit month,
        ' falls back to Today as the calendar's starting date.
        If Not Date.TryParseExact(ctl.Text, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, dte) Then
            dte = Today
        End If
        mFrmMCalender.mdteInDate = dte
        mFrmMCalender.ShowDialog()
        ' The control's text is replaced only when the calendar reports a choice; cancelling
        ' leaves it unchanged.
        If mFrmMCalender.mblnOutFlag Then
            ctl.Text = Format(mFrmMCalender.mdteOutDate, "yyyy/MM/dd")
        End If
    End Sub

    ''' <summary>
    ''' 税込額：部門の売上税区分（2:非課税 以外は課税）と消費税率で税込にする
    ''' </summary>
    Public Function fncGet税込額(ByVal decKIN As Decimal, ByVal int端数処理 As Integer, ByVal intBUMON As Integer) As Decimal
        ' Resizes the shared gobjBumon array to one element, so anything it held before this call
        ' is lost.
        ReDim gobjBumon.mudtBUMON(0)
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = intBUMON
        ' The untaxed amount is returned only when the department lookup succeeds and its URITAX
        ' is 2. A failed lookup falls through to the taxed path.
        If gobjBumon.fnc部門_get() AndAlso gobjBumon.mudtBUMON(0).mintURITAX = 2 Then
            Return decKIN
        End If
        With gobj共通4Out5In
            ' Only the tax part is rounded, with 0 decimal places, and then added to the amount.
            ' For 1000 at a rate of 10, mdecInData is 100, and the result is 1000 plus the rounded
            ' 100.
            .mdecInData = decKIN * gdec消費税率 / 100
            .mintInType = int端数処理
            .mintInKETA = 0
            .sub4Out5In()
            Return decKIN + .mdecOutData
        End With
    End Function

End Module
