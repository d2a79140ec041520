' Stand-in for the company's cntFkeyPanel function-key bar library, written for this program.
' ファンクションキーパネル（F1～F12 / Shift+F1～F12 の24キー、ガイダンス表示）

Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        'キー情報（添字 1～12:F1～F12, 13～24:Shift+F1～F12）
        Public mcntFPintF_FUNC(24) As Boolean       '使用可
        Public mcntFPstrL_NAME(24) As String        'キー名 "F1"
        Public mcntFPstrB_NAME(24) As String        'ボタン名 "終了"
        Public mcntFPcolBColor(24) As Color         '背景色
        Public mcntFPcolFColor(24) As Color         '文字色
        Public mcntFPstrMsg As String = ""          'ガイダンス

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)

        Private mbtnF(12) As FkeyButton
        Private mlblMsg As Label
        Private mblnShift As Boolean                '拡張(Shift)表示中

        'クリックでフォーカスを取らないボタン（PerformClick は使えるよう Selectable はマウス押下中のみ外す）
        Private Class FkeyButton
            Inherits Button
            Public Sub New()
                TabStop = False
                UseMnemonic = False
            End Sub
            Protected Overrides Sub WndProc(ByRef m As Message)
                If m.Msg = &H201 OrElse m.Msg = &H203 Then     'WM_LBUTTONDOWN / WM_LBUTTONDBLCLK
                    SetStyle(ControlStyles.Selectable, False)
                    MyBase.WndProc(m)
                    SetStyle(ControlStyles.Selectable, True)
                Else
                    MyBase.WndProc(m)
                End If
            End Sub
        End Class

        Public Sub New()
            Me.SuspendLayout()
            mlblMsg = New Label With {.Name = "lblMsg", .AutoSize = False, .BorderStyle = BorderStyle.Fixed3D,
                                      .TextAlign = ContentAlignment.MiddleLeft, .UseMnemonic = False}
            Me.Controls.Add(mlblMsg)
            For intI As Integer = 1 To 12
                mbtnF(intI) = New FkeyButton With {.Name = "btnF" & intI, .Tag = intI}
                AddHandler mbtnF(intI).Click, AddressOf subBtn_Click
                AddHandler mbtnF(intI).MouseDown, AddressOf subBtn_MouseDown
                AddHandler mbtnF(intI).MouseUp, AddressOf subBtn_MouseUp
                Me.Controls.Add(mbtnF(intI))
            Next
            Me.TabStop = False
            Me.Size = New Size(800, 99)
            Me.ResumeLayout(False)
            mcntFP_Init()
        End Sub

        ''' <summary>全キー情報・ガイダンスの初期化</summary>
        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = Color.Empty
                mcntFPcolFColor(intI) = Color.Empty
            Next
            mcntFPstrMsg = ""
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
        End Sub

        ''' <summary>表示 1:通常キー 2:拡張(Shift)キー 5:ガイダンス</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mblnShift = (intMode = 2)
                    Dim intOfs As Integer = If(mblnShift, 12, 0)
                    For intI As Integer = 1 To 12
                        Dim intK As Integer = intI + intOfs
                        With mbtnF(intI)
                            .Text = mcntFPstrL_NAME(intK) & vbCrLf & mcntFPstrB_NAME(intK)
                            .BackColor = If(mcntFPcolBColor(intK).IsEmpty, SystemColors.Control, mcntFPcolBColor(intK))
                            .ForeColor = If(mcntFPcolFColor(intK).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intK))
                            .Enabled = mcntFPintF_FUNC(intK)
                        End With
                    Next
                Case Else
                    mlblMsg.Text = mcntFPstrMsg
            End Select
        End Sub

        ''' <summary>Fキー押下（1～12）。拡張表示中は +12。使用可ならイベント発生</summary>
        Public Sub cntFkey_Down_Chk(ByVal intN As Integer)
            If mblnShift AndAlso intN >= 1 AndAlso intN <= 12 Then intN += 12
            If intN < 1 OrElse intN > 24 Then Exit Sub
            If mcntFPintF_FUNC(intN) Then RaiseEvent cntFkey_Down(intN)
        End Sub

        Private Function fncKeyNo(ByVal sender As Object) As Integer
            Return CInt(CType(sender, Control).Tag) + If(mblnShift, 12, 0)
        End Function

        Private Sub subBtn_Click(sender As Object, e As EventArgs)
            Dim intK As Integer = fncKeyNo(sender)
            If mcntFPintF_FUNC(intK) Then RaiseEvent cntFkey_Down(intK)
        End Sub

        Private Sub subBtn_MouseDown(sender As Object, e As MouseEventArgs)
            RaiseEvent cntFkey_Mouse(True, fncKeyNo(sender))
        End Sub

        Private Sub subBtn_MouseUp(sender As Object, e As MouseEventArgs)
            RaiseEvent cntFkey_Mouse(False, fncKeyNo(sender))
        End Sub

        'Mono では UserControl.Focus() がフォームの ActiveControl を更新せず離脱チェックが走らないため補う
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Dim frm As Form = Me.FindForm()
            If frm Is Nothing OrElse frm.ActiveControl Is Me Then Exit Sub
            Dim ctlOld As Control = frm.ActiveControl
            frm.ActiveControl = Me
            If frm.ActiveControl IsNot Me AndAlso ctlOld IsNot Nothing Then ctlOld.Focus()   'チェックNG時は戻す
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)   '画面の拡大縮小の後にも並べ直す
            MyBase.OnLayout(e)
            subLayout()
        End Sub

        '配置：上段ガイダンス、下段 4キー×3組
        Private Sub subLayout()
            If mlblMsg Is Nothing Then Exit Sub
            Dim intH As Integer = Me.ClientSize.Height
            Dim intMsgH As Integer = Math.Min(28, intH \ 3)
            mlblMsg.SetBounds(0, 0, Me.ClientSize.Width, intMsgH)
            Dim intGap As Integer = 8
            Dim intBW As Integer = Math.Max(10, (Me.ClientSize.Width - intGap * 2 - 4) \ 12)
            For intI As Integer = 1 To 12
                Dim intX As Integer = 2 + (intI - 1) * intBW + ((intI - 1) \ 4) * intGap
                mbtnF(intI).SetBounds(intX, intMsgH + 2, intBW - 2, intH - intMsgH - 4)
            Next
        End Sub

    End Class

End Namespace
