Option Explicit On

''' <summary>
''' 特売明細（TOKBI）と配信用特売明細（STOKBI）
''' </summary>
Public Class clsTOKBI

    Public mintKaisya As Integer
    Public mintTenpo As Integer
    Public mintCd As Integer
    Public mstrNM As String
    Public mintTNMTNO As Integer
    Public mstrPGMID As String
    Public mlngTANTO As Long
    Public mblnTAISYO_Add As Boolean        '特売対象外商品の追加可
    Public mudtM() As 明細                   '1 から
    ''' <summary>
    ''' Number of entries in mudtM that Fnc特売実行処理_Go walks. It is set by the caller, separately from
    ''' the read count.
    ''' </summary>
    Public mintM_udt_Max As Integer
    ''' <summary>
    ''' Row count found by FncData_Get. mudtM is sized to this count, and index 0 is left unused.
    ''' </summary>
    Public mintM_Raed_Max As Integer

    ''' <summary>
    ''' The column list and the parameter list share one order. The arguments passed to subExecute
    ''' for the TOKBI and STOKBI inserts must follow that same order.
    ''' </summary>
    Private Const C_COLUMNS As String = "KAISYA, TENPO, CD, GYO, JAN, DKIN, UKIN, TAISYO, STRDATE, ENDDATE, STRTIME, ENDTIME, MIX, TNMTNO, PGMID, TANTO"
    Private Const C_VALUES As String = "@KAISYA, @TENPO, @CD, @GYO, @JAN, @DKIN, @UKIN, @TAISYO, @STRDATE, @ENDDATE, @STRTIME, @ENDTIME, @MIX, @TNMTNO, @PGMID, @TANTO"

    ''' <summary>
    ''' 特売番号の TOKBI・STOKBI 件数（エラー時は -1）
    ''' </summary>
    Public Function FncGetCount(ByRef blnConnect As Boolean) As Integer
        Try
            subConnect(blnConnect)
            ' Both tables are summed in one query, so rows in either table count. For example, 3
            ' TOKBI rows and 3 STOKBI rows give 6.
            Dim dtb As DataTable = fncGetTable("SELECT (SELECT COUNT(*) FROM TOKBI WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD)" &
                                               " + (SELECT COUNT(*) FROM STOKBI WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD) AS CNT",
                                               mintKaisya, mintTenpo, mintCd)
            Return CInt(dtb.Rows(0).Item("CNT"))
        Catch ex As Exception
            ' Any failure, including failing to open the connection, gives -1, which is distinct
            ' from a valid count of 0.
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 特売明細を mudtM(1～) に読込む
    ''' </summary>
    Public Function FncData_Get(ByRef blnConnect As Boolean) As Boolean
        Try
            subConnect(blnConnect)
            Dim dtb As DataTable = fncGetTable("SELECT * FROM TOKBI WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD ORDER BY GYO",
                                               mintKaisya, mintTenpo, mintCd)
            mintM_Raed_Max = dtb.Rows.Count
            ' ReDim with the count gives indexes 0 to count, so rows map to 1 to count. With no
            ' rows, only index 0 exists and the method still returns True.
            ReDim mudtM(mintM_Raed_Max)
            For i As Integer = 1 To mintM_Raed_Max
                ' Rows are ordered by GYO, so mudtM(1) holds the lowest line number.
                Dim row As DataRow = dtb.Rows(i - 1)
                With mudtM(i)
                    .lngJAN = CLng(row.Item("JAN"))
                    .decDKIN = CDec(row.Item("DKIN"))
                    .decUKIN = CDec(row.Item("UKIN"))
                    .intTAISYO = CInt(row.Item("TAISYO"))
                    .intSTRDATE = CInt(row.Item("STRDATE"))
                    .intENDDATE = CInt(row.Item("ENDDATE"))
                    .intSTRTIME = CInt(row.Item("STRTIME"))
                    .intENDTIME = CInt(row.Item("ENDTIME"))
                    .intMIX = CInt(row.Item("MIX"))
                End With
            Next
        Catch ex As Exception
            ' On failure mudtM may be only partly filled, while mintM_Raed_Max already holds the
            ' full row count.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 配信店舗ごとに特売名称・特売明細・配信用明細を書き直す（１トランザクション）
    ''' </summary>
    Public Function Fnc特売実行処理_Go(ByVal intTENPO() As Integer) As Boolean
        ' Uses the shared connection, which must already be open. One transaction covers every
        ' store, so a failure anywhere undoes all of them.
        Dim cnn As IDbConnection = gobjCommDB.mcnnMate
        Dim trn As IDbTransaction = cnn.BeginTransaction()
        Try
            For Each intTen As Integer In intTENPO
                ' Deleting first turns the write into a full replacement of this sale for the
                ' store, across the header and both detail tables.
                For Each strTable As String In New String() {"TOKNM", "TOKBI", "STOKBI"}
                    subExecute(trn, "DELETE FROM " & strTable & " WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD", mintKaisya, intTen, mintCd)
                Next
                ' The header dates and times come from detail row 1, so mudtM must have an entry
                ' at index 1.
                With mudtM(1)
                    subExecute(trn, "INSERT INTO TOKNM (KAISYA, TENPO, CD, NM, STRDATE, ENDDATE, STRTIME, ENDTIME)" &
                               " VALUES (@KAISYA, @TENPO, @CD, @NM, @STRDATE, @ENDDATE, @STRTIME, @ENDTIME)",
                               mintKaisya, intTen, mintCd, mstrNM, .intSTRDATE, .intENDDATE, .intSTRTIME, .intENDTIME)
                End With
                ' Line numbers restart at 1 for each store and skip deleted rows. For example, if
                ' row 2 of 3 is marked deleted, rows 1 and 3 get GYO 1 and 2.
                Dim intGYO As Integer = 0
                For i As Integer = 1 To mintM_udt_Max
                    If mudtM(i).intchkDelete = 0 Then
                        intGYO += 1
                        ' Each kept row is written to both tables with identical values.
                        For Each strTable As String In New String() {"TOKBI", "STOKBI"}
                            With mudtM(i)
                                subExecute(trn, "INSERT INTO " & strTable & " (" & C_COLUMNS & ") VALUES (" & C_VALUES & ")",
                                           mintKaisya, intTen, mintCd, intGYO, .lngJAN, .decDKIN, .decUKIN, .intTAISYO,
                                           .intSTRDATE, .intENDDATE, .intSTRTIME, .intENDTIME, .intMIX, mintTNMTNO, mstrPGMID, mlngTANTO)
                            End With
                        Next
                    End If
                Next
            Next
            trn.Commit()
        Catch ex As Exception
            ' Rollback undoes the deletes and inserts for every store already processed in this
            ' call.
            trn.Rollback()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Values are bound by position through subAddParam, so the argument order must match the order
    ''' of the parameters in strSQL.
    ''' </summary>
    Private Sub subExecute(ByVal trn As IDbTransaction, ByVal strSQL As String, ByVal ParamArray objValue() As Object)
        Using cmd As IDbCommand = trn.Connection.CreateCommand()
            cmd.Transaction = trn
            cmd.CommandText = strSQL
            subAddParam(cmd, objValue)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' blnConnect is set to True only when this call opened the connection. It is never reset to
    ''' False here.
    ''' </summary>
    Private Sub subConnect(ByRef blnConnect As Boolean)
        If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then
            gobjCommDB.mcnnMate.Open()
            blnConnect = True
        End If
    End Sub

End Class
