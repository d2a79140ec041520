Option Explicit On

''' <summary>
''' 特売入力 共通定義
''' </summary>
Public Module modMT0510B

    '処理モード
    Public Enum 処理Mode
        ''' <summary>
        ''' The members take the default values 0 to 3, so an unset genmMode reads as Free.
        ''' </summary>
        Free
        新規
        変更
        削除
    End Enum

    'ヘッダー項目（gudt項目Data の添字）
    Public Enum KeyCtrl
        店舗 = 2
        特売番号 = 3
        特売名称 = 4
        適用日付_From = 5
        適用日付_To = 6
        適用時刻_From = 7
        適用時刻_To = 8
    End Enum

    '画面定義の項目
    Public Structure 項目
        Dim strName As String
        Dim intLevel As Integer
        Dim intInit As Integer
        Dim intIndex As Integer
        Dim intTabStop As Integer
        Dim intFocus As Integer
        Dim strNewSet As String
        Dim strMemo1 As String
        Dim strMemo2 As String
    End Structure

    '特売明細（TOKBI の１行）
    Public Structure 明細
        ''' <summary>
        ''' Long, because a 13-digit JAN such as 4901234567894 exceeds the Integer limit of
        ''' 2147483647.
        ''' </summary>
        Dim lngJAN As Long
        Dim decDKIN As Decimal
        Dim decUKIN As Decimal
        Dim intTAISYO As Integer
        Dim intchkDelete As Integer
        Dim intSTRDATE As Integer
        Dim intENDDATE As Integer
        Dim intSTRTIME As Integer
        Dim intENDTIME As Integer
        Dim intMIX As Integer
    End Structure

    '明細の商品情報（表示用）
    Public Structure 明細Etc
        Dim strJAN_NM As String
        Dim intBumon As Integer
        Dim intTax As Integer
        Dim decDKIN_SYOHN As Decimal
        Dim decUKIN_SYOHN As Decimal
        Dim decDKINS_SYOHN As Decimal
        Dim decUKINS_SYOHN As Decimal
        Dim decTEIKA_SYOHN As Decimal
    End Structure

    Public genmMode As 処理Mode
    ''' <summary>
    ''' Declared with upper bound 8, so indices run from 0 to 8; the KeyCtrl values 2 (店舗) to 8
    ''' (適用時刻_To) index into it, and 8 is the highest valid value.
    ''' </summary>
    Public gudt項目Data(8) As 項目
    Public gudtMeisai() As 明細          '1 からグリッドの行順
    Public gudtEtc() As 明細Etc
    Public gintReadMax As Integer
    Public gdtbTENPO As DataTable       '店舗（CD, NM）
    Public gdtbTOKNM As DataTable       '特売名称（CD, NM）
    Public gblnFlgGuidMsg残す As Boolean
    ''' <summary>
    ''' Created at module initialisation; fncStartMain sets its mblnTAISYO_Add from the settings
    ''' file.
    ''' </summary>
    Public gobjTOKBI As New clsTOKBI

    Public Sub Main()
        ' Runs the message loop until frmMT0510B closes, which ends the program.
        Application.Run(New frmMT0510B)
    End Sub

    ''' <summary>
    ''' マスター読込（店舗）。正常時 ""、エラー時はメッセージ
    ''' </summary>
    Public Function fncInitDB() As String
        Try
            ' On failure gdtbTENPO keeps its previous value, which is Nothing on the first call;
            ' subMF_Index_Get_Tenpo reads its Rows, so this must succeed first.
            gdtbTENPO = fncGetTable("SELECT CD, NM FROM TENPO WHERE KAISYA = @KAISYA ORDER BY CD", gintIni会社)
        Catch ex As Exception
            Return "店舗マスターの取得エラー" & vbCrLf & ex.Message
        End Try
        ' An empty string signals success; any other return value is the message to show.
        Return ""
    End Function

    ''' <summary>
    ''' SQL を実行して DataTable を返す（@KAISYA, @TENPO の順に値を渡す）
    ''' </summary>
    Public Function fncGetTable(ByVal strSQL As String, ByVal ParamArray objValue() As Object) As DataTable
        ' Any exception from the command or the reader passes up to the caller; fncInitDB is one
        ' caller that catches it.
        Dim dtb As New DataTable
        Using cmd As IDbCommand = gobjCommDB.mcnnMate.CreateCommand()
            cmd.CommandText = strSQL
            subAddParam(cmd, objValue)
            ' Load reads every row before the reader and the command are disposed, so the returned
            ' table stays usable after the connection is used again.
            Using rdr As IDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
        End Using
        Return dtb
    End Function

    ''' <summary>
    ''' SQL 中の @名前 に出現順で値を設定する
    ''' </summary>
    Public Sub subAddParam(ByVal cmd As IDbCommand, ByVal objValue() As Object)
        Dim mch As Text.RegularExpressions.MatchCollection
        mch = Text.RegularExpressions.Regex.Matches(cmd.CommandText, "@\w+")
        Dim lst As New List(Of String)
        For Each m As Text.RegularExpressions.Match In mch
            ' Only the first occurrence of each name is kept, so "A = @KAISYA OR B = @KAISYA"
            ' needs just one value.
            If Not lst.Contains(m.Value) Then lst.Add(m.Value)
        Next
        ' Values are paired with the distinct names by order of first appearance, not by name. If
        ' there are fewer values than names, objValue(i) throws IndexOutOfRangeException; extra
        ' values are ignored.
        For i As Integer = 0 To lst.Count - 1
            Dim prm As IDbDataParameter = cmd.CreateParameter()
            ' The parameter name is stored without the leading @.
            prm.ParameterName = lst(i).Substring(1)
            prm.Value = objValue(i)
            cmd.Parameters.Add(prm)
        Next
    End Sub

End Module
