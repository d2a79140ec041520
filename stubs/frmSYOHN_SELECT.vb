' Stand-in for the company's product selection dialog (frmSYOHN_SELECT), written for this program:
' lists the products of SYOHN for a company and store and returns the one or more picked.
Namespace frmSYOHN_SELECT

    Public Class mFrmSYOHN_SELECT
        Inherits Form

        Public Structure OutData
            Dim lngCD As Long
            Dim strSYOHNNM As String
            Dim intBUMON As Integer
            Dim intTAX As Integer
            Dim decDKINS As Decimal
            Dim decUKINS As Decimal
            Dim decTEIKA As Decimal
            Dim intMIX As Integer
        End Structure

        '--入力
        Public CommDB As clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        Public mintInTENPO As Integer
        Public mblnMultiSelect As Boolean
        Public mbln初期表示 As Boolean           'True : 開いた時に一覧表示
        Public mintSyohnTenpoLock As Integer     '0 以外 : 店舗変更不可
        '--出力
        Public mblnOutFlag As Boolean
        Public mintOutSYOHN_Max As Integer
        Public mudtOutSYOHN() As OutData

        Public rbn定価 As New RadioButton With {.Text = "定価", .Location = New Point(160, 10), .AutoSize = True}
        Public rbn売単価 As New RadioButton With {.Text = "売単価", .Location = New Point(230, 10), .AutoSize = True}
        Friend txtTENPO As New TextBox With {.Location = New Point(60, 8), .Width = 80}
        Friend WithEvents btn検索 As New Button With {.Text = "検索", .Location = New Point(320, 6)}
        Friend WithEvents dgvSYOHN As New DataGridView With {.Location = New Point(10, 40), .Size = New Size(560, 330),
            .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Friend WithEvents btnOK As New Button With {.Text = "選択", .Location = New Point(400, 380)}
        Friend WithEvents btnCancel As New Button With {.Text = "戻る", .Location = New Point(490, 380)}
        Private mdtbSYOHN As DataTable

        Public Sub New()
            Me.Text = "商品選択"
            Me.ClientSize = New Size(580, 412)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {New Label With {.Text = "店舗", .Location = New Point(10, 11), .AutoSize = True},
                                                txtTENPO, rbn定価, rbn売単価, btn検索, dgvSYOHN, btnOK, btnCancel})
            AddHandler rbn定価.CheckedChanged, AddressOf subDisp
        End Sub

        Private Sub mFrmSYOHN_SELECT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            mblnOutFlag = False
            mintOutSYOHN_Max = 0
            txtTENPO.Text = mintInTENPO.ToString
            txtTENPO.Enabled = (mintSyohnTenpoLock = 0)
            dgvSYOHN.MultiSelect = mblnMultiSelect
            If Not rbn売単価.Checked Then rbn定価.Checked = True
            If mbln初期表示 Then subRead()
        End Sub

        Private Sub btn検索_Click(sender As Object, e As EventArgs) Handles btn検索.Click
            subRead()
        End Sub

        ''' <summary>
        ''' 店舗の商品（削除済みを除く）を読込む
        ''' </summary>
        Private Sub subRead()
            mdtbSYOHN = New DataTable
            Using cmd As IDbCommand = CommDB.mcnnMate.CreateCommand()
                cmd.CommandText = "SELECT CD, NM, BUMON, URITAX, DKINS, UKINS, TEIKA, MIX FROM SYOHN" &
                                  " WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND DELDATE = 0 ORDER BY CD"
                clsSYOHN.mclsSYOHN.subParam(cmd, "KAISYA", mintInKaisya)
                clsSYOHN.mclsSYOHN.subParam(cmd, "TENPO", CInt(Val(txtTENPO.Text)))
                Using rdr As IDataReader = cmd.ExecuteReader()
                    mdtbSYOHN.Load(rdr)
                End Using
            End Using
            subDisp(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' 一覧表示（価格は 定価 / 売単価 の選択に従う）
        ''' </summary>
        Private Sub subDisp(sender As Object, e As EventArgs)
            If mdtbSYOHN Is Nothing Then Exit Sub
            dgvSYOHN.Rows.Clear()
            If dgvSYOHN.ColumnCount = 0 Then
                dgvSYOHN.Columns.Add("CD", "コード")
                dgvSYOHN.Columns.Add("NM", "名称")
                dgvSYOHN.Columns.Add("BUMON", "部門")
                dgvSYOHN.Columns.Add("PRICE", "")
                dgvSYOHN.Columns("NM").Width = 220
            End If
            dgvSYOHN.Columns("PRICE").HeaderText = If(rbn定価.Checked, "定価", "売単価")
            For Each row As DataRow In mdtbSYOHN.Rows
                dgvSYOHN.Rows.Add(row.Item("CD"), row.Item("NM"), row.Item("BUMON"), row.Item(If(rbn定価.Checked, "TEIKA", "UKINS")))
            Next
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click, dgvSYOHN.CellDoubleClick
            If dgvSYOHN.SelectedRows.Count = 0 Then Exit Sub
            Dim lstRow As New List(Of Integer)
            For Each dgr As DataGridViewRow In dgvSYOHN.SelectedRows
                lstRow.Add(dgr.Index)
            Next
            lstRow.Sort()
            ReDim mudtOutSYOHN(lstRow.Count - 1)
            For i As Integer = 0 To lstRow.Count - 1
                Dim row As DataRow = mdtbSYOHN.Rows(lstRow(i))
                With mudtOutSYOHN(i)
                    .lngCD = CLng(row.Item("CD"))
                    .strSYOHNNM = row.Item("NM").ToString
                    .intBUMON = CInt(row.Item("BUMON"))
                    .intTAX = CInt(row.Item("URITAX"))
                    .decDKINS = CDec(row.Item("DKINS"))
                    .decUKINS = CDec(row.Item("UKINS"))
                    .decTEIKA = CDec(row.Item("TEIKA"))
                    .intMIX = CInt(row.Item("MIX"))
                End With
            Next
            mintOutSYOHN_Max = lstRow.Count
            mblnOutFlag = True
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
            Me.Close()
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            Me.Owner = Nothing      'Mono は親の残った画面をファイナライザーで破棄すると落ちる
        End Sub

    End Class

End Namespace
