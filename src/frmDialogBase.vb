Option Explicit On

''' <summary>
''' ダイアログ共通（閉じたら親を外す：Mono は親の残った画面をファイナライザーで破棄すると落ちる）
''' </summary>
Public Class frmDialogBase
    Inherits Form

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        ' Clearing Owner after the base handler has run detaches the closed dialog from its parent
        ' form.
        Me.Owner = Nothing
    End Sub

End Class
