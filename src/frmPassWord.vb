Option Explicit On

''' <summary>
''' パスワード入力（ShowDialog 後 mintPassWord、取消は -1）
''' </summary>
Public Class frmPassWord
    Inherits frmDialogBase

    ''' <summary>
    ''' Reads -1 when the dialog was cancelled or closed without OK, because the value is reset to
    ''' -1 each time the form is shown; a confirmed entry is never -1, since fncCheck_CInt keeps
    ''' only digits.
    ''' </summary>
    Public mintPassWord As Integer

    ''' <summary>
    ''' MaxLength 9 keeps the entry within Integer range: 999999999 is below 2147483647, so the
    ''' conversion in btnOK_Click cannot overflow.
    ''' </summary>
    Friend txtPassWord As New TextBox With {.Location = New Point(110, 16), .Width = 100, .UseSystemPasswordChar = True, .MaxLength = 9}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(40, 52)}
    Friend WithEvents btnCancel As New Button With {.Text = "取消", .Location = New Point(130, 52)}

    Public Sub New()
        Me.Text = "パスワード"
        Me.ClientSize = New Size(240, 90)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {New Label With {.Text = "パスワード :", .Location = New Point(16, 19), .AutoSize = True},
                                            txtPassWord, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' The same instance is shown again and again, so the result and the box are cleared on every
    ''' show, not only once in New.
    ''' </summary>
    Private Sub frmPassWord_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            mintPassWord = -1
            txtPassWord.Text = ""
            txtPassWord.Focus()
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Non-digit characters are dropped, so "12a3" gives 123 and an empty box gives 0.
        mintPassWord = fncCheck_CInt(txtPassWord.Text)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        mintPassWord = -1
        Me.Close()
    End Sub

End Class
