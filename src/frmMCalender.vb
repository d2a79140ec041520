Option Explicit On

''' <summary>
''' カレンダー（日付を選ぶと mblnOutFlag = True、mdteOutDate）
''' </summary>
Public Class frmMCalender
    Inherits frmDialogBase

    ''' <summary>
    ''' Date shown each time the form becomes visible. It defaults to the day the instance was
    ''' created.
    ''' </summary>
    Public mdteInDate As Date = Today
    ''' <summary>
    ''' Reset to False on every showing, so it reflects only the latest use of the dialog.
    ''' </summary>
    Public mblnOutFlag As Boolean
    Public mdteOutDate As Date

    Friend WithEvents calDate As New MonthCalendar With {.Location = New Point(8, 8), .MaxSelectionCount = 1}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(8, 180)}
    Friend WithEvents btnCancel As New Button With {.Text = "取消", .Location = New Point(100, 180)}

    Public Sub New()
        Me.Text = "カレンダー"
        Me.ClientSize = New Size(250, 212)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {calDate, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' Resetting on VisibleChanged rather than in the constructor lets one instance be shown
    ''' repeatedly.
    ''' </summary>
    Private Sub frmMCalender_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            mblnOutFlag = False
            calDate.SetDate(mdteInDate)
        End If
    End Sub

    ''' <summary>
    ''' Also handles DateSelected, so clicking a date accepts it immediately, the same as pressing
    ''' OK.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, calDate.DateSelected
        mdteOutDate = calDate.SelectionStart
        mblnOutFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves mdteOutDate unchanged, so callers must check mblnOutFlag before reading it.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
