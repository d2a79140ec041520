' Stand-in for the company's NnsTextBox input control library, written for this program.
' 入力チェック付きテキストボックス（Enterで次項目、離脱時の形式チェック）

Imports System.ComponentModel
Imports System.Text

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            なし
            英数字記号
        End Enum

        Public Enum USE_MODE
            数値
            日付
            時刻
            文字列
            数字
        End Enum

        '離脱チェック全体の有効/無効（Fキーのマウス押下中は False）
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.なし
        Public Property NnsDecimal As Integer = 0
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean = False
        Public Property NnsExitCheck As Boolean = True
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer = 32767
        Public Property NnsMaxValue As Decimal = 0D
        Public Property NnsMinValue As Decimal = 0D
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean = True
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean = True
        Public Property Nnsﾏｲﾅｽ As Boolean = False
        Public Property NnsMode As USE_MODE = USE_MODE.文字列

        '***** Enter で次の項目へ（先にフォームの KeyDown ハンドラを実行）
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode <> Keys.Enter OrElse e.Alt OrElse e.Control Then Exit Sub
            If Not e.Handled AndAlso NnsNextFocus AndAlso Me.Focused Then
                Dim ctlTop As Control = Me.FindForm()
                If ctlTop Is Nothing Then ctlTop = Me.Parent
                If ctlTop IsNot Nothing Then ctlTop.SelectNextControl(Me, True, True, True, True)
            End If
            e.Handled = True
            e.SuppressKeyPress = True   'ビープ音を消す
        End Sub

        '***** 入力文字の制限
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled Then Exit Sub
            Dim chrK As Char = e.KeyChar
            If chrK = ControlChars.Cr Then e.Handled = True : Exit Sub
            If Char.IsControl(chrK) Then Exit Sub
            Dim strOK As String
            Select Case NnsMode
                Case USE_MODE.数値 : strOK = "0123456789.-"
                Case USE_MODE.数字 : strOK = "0123456789"
                Case USE_MODE.日付 : strOK = "0123456789/"
                Case USE_MODE.時刻 : strOK = "0123456789:"
                Case Else : Exit Sub
            End Select
            If strOK.IndexOf(chrK) < 0 Then e.Handled = True
        End Sub

        '***** 入った時に全選択
        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then Me.SelectAll()
        End Sub

        '***** 離脱時チェック
        Protected Overrides Sub OnValidating(e As CancelEventArgs)
            If NnsExitCheck AndAlso NnsExitCheckSh AndAlso Me.Text.Trim() <> "" Then
                Dim strOut As String = ""
                If fncCheck(Me.Text, strOut) Then
                    If strOut <> Me.Text Then Me.Text = strOut
                Else
                    If NnsMsg <> "" Then
                        MessageBox.Show(NnsMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    e.Cancel = True
                    Me.SelectAll()
                    Exit Sub
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

        ''' <summary>モード別チェック。正しければ True と表示形 strOut</summary>
        Private Function fncCheck(ByVal strIn As String, ByRef strOut As String) As Boolean
            Dim strT As String = strIn.Trim()
            strOut = strT
            Select Case NnsMode
                Case USE_MODE.数値
                    Dim decV As Decimal
                    If Not Decimal.TryParse(strT, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, decV) Then Return False
                    If decV < 0 AndAlso Not Nnsﾏｲﾅｽ Then Return False
                    If decV < NnsMinValue Then Return False
                    If NnsMaxValue > 0 AndAlso decV > NnsMaxValue Then Return False
                    If NnsFormat <> "" Then strOut = decV.ToString(NnsFormat) Else strOut = decV.ToString()
                    Return True

                Case USE_MODE.数字
                    For Each chrC As Char In strT
                        If chrC < "0"c OrElse chrC > "9"c Then Return False
                    Next
                    Return True

                Case USE_MODE.日付
                    Dim strY As String, strM As String, strD As String
                    If strT.Contains("/") Then
                        Dim strP() As String = strT.Split("/"c)
                        If strP.Length <> 3 OrElse strP(0).Length <> 4 Then Return False
                        strY = strP(0) : strM = strP(1) : strD = strP(2)
                    ElseIf strT.Length = 8 Then
                        strY = strT.Substring(0, 4) : strM = strT.Substring(4, 2) : strD = strT.Substring(6, 2)
                    Else
                        Return False
                    End If
                    Dim intY, intM, intD As Integer
                    If Not (fncIsNum(strY) AndAlso fncIsNum(strM) AndAlso fncIsNum(strD)) Then Return False
                    intY = CInt(strY) : intM = CInt(strM) : intD = CInt(strD)
                    If intY = 0 AndAlso intM = 0 AndAlso intD = 0 Then strOut = "0000/00/00" : Return True
                    If intY < 1 OrElse intM < 1 OrElse intM > 12 OrElse intD < 1 Then Return False
                    If intD > Date.DaysInMonth(intY, intM) Then Return False
                    strOut = New Date(intY, intM, intD).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
                    Return True

                Case USE_MODE.時刻
                    Dim strH As String, strMi As String
                    If strT.Contains(":") Then
                        Dim strP() As String = strT.Split(":"c)
                        If strP.Length <> 2 OrElse strP(1).Length <> 2 Then Return False
                        strH = strP(0) : strMi = strP(1)
                    ElseIf strT.Length = 3 OrElse strT.Length = 4 Then
                        strH = strT.Substring(0, strT.Length - 2) : strMi = strT.Substring(strT.Length - 2)
                    Else
                        Return False
                    End If
                    If strH.Length < 1 OrElse strH.Length > 2 Then Return False
                    If Not (fncIsNum(strH) AndAlso fncIsNum(strMi)) Then Return False
                    If CInt(strH) > 23 OrElse CInt(strMi) > 59 Then Return False
                    strOut = CInt(strH).ToString("00") & ":" & CInt(strMi).ToString("00")
                    Return True

                Case Else   '文字列
                    Return NnsMaxByte <= 0 OrElse fncByteLen(strIn) <= NnsMaxByte
            End Select
        End Function

        Private Shared Function fncIsNum(ByVal strV As String) As Boolean
            If strV.Length = 0 Then Return False
            For Each chrC As Char In strV
                If chrC < "0"c OrElse chrC > "9"c Then Return False
            Next
            Return True
        End Function

        'Shift_JIS でのバイト数
        Private Shared Function fncByteLen(ByVal strV As String) As Integer
            Try
                Return Encoding.GetEncoding("Shift_JIS").GetByteCount(strV)
            Catch ex As Exception
                Return Encoding.UTF8.GetByteCount(strV)
            End Try
        End Function

    End Class

End Namespace
