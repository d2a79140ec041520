Option Explicit On

''' <summary>
''' マスター検索（mintInMaster 3:店舗 14:担当者 20:特売名称、条件1 はコード範囲・店舗）
''' </summary>
Public Class frmMs_Get
    Inherits frmDialogBase

    '--入力
    Public mintInMaster As Integer
    ''' <summary>
    ''' Callers set these inputs before ShowDialog, and the form reads them each time it becomes
    ''' visible, so one instance can be reused for different masters.
    ''' </summary>
    Public mintInKaisya As Integer
    Public mblnInCond1_Flag As Boolean
    Public mstrInCond1_Name As String
    Public mlngInCond1_From As Long
    Public mlngInCond1_To As Long
    Public mblnInCond2_Flag As Boolean
    Public mstrInCond2_Name As String
    Public mlngInCond2_From As Long
    Public mlngInCond2_To As Long
    '--出力
    Public mblnOutFlag As Boolean
    ''' <summary>
    ''' mlngOutCD stays -1 and mblnOutFlag False until a row is chosen; fnc検索ByMasterGet reads the
    ''' code only when the flag is True.
    ''' </summary>
    Public mlngOutCD As Long
    Public mstrOutNM As String

    Friend lblCond1 As New Label With {.Location = New Point(10, 13), .AutoSize = True}
    Friend txtFrom As New TextBox With {.Location = New Point(110, 10), .Width = 70}
    Friend txtTo As New TextBox With {.Location = New Point(200, 10), .Width = 70}
    Friend WithEvents btn検索 As New Button With {.Text = "検索", .Location = New Point(290, 8)}
    Friend WithEvents dgvList As New DataGridView With {.Location = New Point(10, 40), .Size = New Size(370, 380),
        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
        .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .MultiSelect = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Friend WithEvents btnOK As New Button With {.Text = "選択", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Friend WithEvents btnCancel As New Button With {.Text = "戻る", .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    Public Sub New()
        Me.Text = "マスター検索"
        Me.ClientSize = New Size(390, 460)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.CancelButton = btnCancel
        btnOK.Location = New Point(210, 428)
        btnCancel.Location = New Point(300, 428)
        dgvList.Columns.Add("CD", "コード")
        dgvList.Columns.Add("NM", "名称")
        dgvList.Columns("NM").Width = 250
        Me.Controls.AddRange(New Control() {lblCond1, txtFrom, New Label With {.Text = "～", .Location = New Point(183, 13), .AutoSize = True},
                                            txtTo, btn検索, dgvList, btnOK, btnCancel})
    End Sub

    Private Sub frmMs_Get_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Outputs are reset on every show, so a dialog closed without choosing does not report the
        ' previous pick; the condition controls follow the flag and the list is read at once.
        If Not Me.Visible Then Exit Sub
        mblnOutFlag = False
        mlngOutCD = -1
        mstrOutNM = ""
        For Each ctl As Control In New Control() {lblCond1, txtFrom, txtTo, btn検索}
            ctl.Visible = mblnInCond1_Flag
        Next
        lblCond1.Text = mstrInCond1_Name
        txtFrom.Text = mlngInCond1_From.ToString
        txtTo.Text = mlngInCond1_To.ToString
        subRead()
        dgvList.Focus()
    End Sub

    Private Sub btn検索_Click(sender As Object, e As EventArgs) Handles btn検索.Click
        subRead()
    End Sub

    ''' <summary>
    ''' マスターの一覧を読込む
    ''' </summary>
    Private Sub subRead()
        Dim strSQL As String
        ' Only master numbers 3, 14 and 20 build a query; any other number returns before the grid
        ' is touched.
        Select Case mintInMaster
            Case 3
                strSQL = "SELECT CD, NM FROM TENPO WHERE KAISYA = @KAISYA"
                ' For master 3 the range limits the store codes, for master 20 it limits the
                ' owning store, and the staff list takes no range.
                If mblnInCond1_Flag Then strSQL &= " AND CD BETWEEN @FROM AND @TO"
            Case 14
                strSQL = "SELECT CD, NM FROM TANTO WHERE KAISYA = @KAISYA"
            Case 20
                strSQL = "SELECT CD, NM FROM TOKNM WHERE KAISYA = @KAISYA"
                If mblnInCond1_Flag Then strSQL &= " AND TENPO BETWEEN @FROM AND @TO"
            Case Else
                Exit Sub
        End Select
        ' The bounds come from the text boxes, not the fields, so a range edited there applies
        ' when 検索 is pressed; both bounds are passed even for master 14.
        Dim dtb As DataTable = fncGetTable(strSQL & " ORDER BY CD", mintInKaisya, fncCheck_CLng(txtFrom.Text), fncCheck_CLng(txtTo.Text))
        dgvList.Rows.Clear()
        For Each row As DataRow In dtb.Rows
            dgvList.Rows.Add(row.Item("CD"), row.Item("NM"))
        Next
    End Sub

    ''' <summary>
    ''' Double-clicking a cell picks the same way as the button; with no current row nothing is
    ''' chosen and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, dgvList.CellDoubleClick
        If dgvList.CurrentRow Is Nothing Then Exit Sub
        ' Column 0 holds the code and column 1 the name, in the order the constructor added them.
        mlngOutCD = CLng(dgvList.CurrentRow.Cells(0).Value)
        mstrOutNM = dgvList.CurrentRow.Cells(1).Value.ToString
        mblnOutFlag = True
        Me.Close()
    End Sub

    Private Sub frmMs_Get_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets Enter pick the current row even while a text box has focus, and Handled
        ' stops the key going further.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            btnOK_Click(sender, e)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing here leaves mblnOutFlag False, which callers read as no selection.
        Me.Close()
    End Sub

End Class
