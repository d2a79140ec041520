Option Explicit On

''' <summary>
''' 配信店舗選択（Yes : mlstSelTenpo に選んだ店舗）
''' </summary>
Public Class frmMT0510B_配信
    Inherits frmDialogBase

    ''' <summary>
    ''' The caller sets this store code and mdtbInTenpo, which needs CD and NM columns, before
    ''' showing the form, because Load reads both.
    ''' </summary>
    Public mintInTenpo As Integer
    Public mdtbInTenpo As DataTable
    Public mlstSelTenpo As New List(Of Integer)

    Friend clbTenpo As New CheckedListBox With {.Location = New Point(10, 10), .Size = New Size(300, 300), .CheckOnClick = True}
    Friend WithEvents btnOK As New Button With {.Text = "実行", .Location = New Point(140, 320)}
    Friend WithEvents btnCancel As New Button With {.Text = "戻る", .Location = New Point(230, 320)}

    Public Sub New()
        Me.Text = "配信店舗選択"
        Me.ClientSize = New Size(320, 352)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {clbTenpo, btnOK, btnCancel})
    End Sub

    Private Sub frmMT0510B_配信_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '処理中の店舗を先頭に選択
        For Each row As DataRow In mdtbInTenpo.Select("CD = " & mintInTenpo)
            clbTenpo.Items.Add(fncItem(row), True)
        Next
        For Each row As DataRow In mdtbInTenpo.Select("CD <> " & mintInTenpo, "CD")
            clbTenpo.Items.Add(fncItem(row), False)
        Next
    End Sub

    ''' <summary>
    ''' The code is padded to five characters so btnOK_Click can read it back from the first five,
    ''' as store 12 gives "   12 name".
    ''' </summary>
    Private Function fncItem(ByVal row As DataRow) As String
        Return CInt(row.Item("CD")).ToString.PadLeft(5) & " " & row.Item("NM").ToString
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        mlstSelTenpo.Clear()
        For Each objItem As Object In clbTenpo.CheckedItems
            mlstSelTenpo.Add(fncCheck_CInt(objItem.ToString.Substring(0, 5)))
        Next
        ' With nothing checked the message shows and DialogResult is left unset, so the dialog
        ' stays open for another choice.
        If mlstSelTenpo.Count = 0 Then
            MessageBox.Show("配信する店舗を選択して下さい。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Setting DialogResult on a modal form closes it; only this path returns Yes, with
        ' mlstSelTenpo holding the checked store codes.
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
