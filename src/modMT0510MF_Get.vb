Option Explicit On

''' <summary>
''' マスター一覧のコンボボックス表示
''' </summary>
Public Module modMT0510MF_Get

    ''' <summary>
    ''' 店舗一覧（gdtbTENPO と同じ順）
    ''' </summary>
    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        cbo.Items.Clear()
        For Each row As DataRow In gdtbTENPO.Rows
            ' The code is padded to five digits, so CD 12 shows as "00012 " followed by the name.
            ' Item n matches row n of gdtbTENPO, so SelectedIndex maps straight back to that row.
            cbo.Items.Add(Format(row.Item("CD"), "00000") & " " & row.Item("NM").ToString)
        Next
    End Sub

    ''' <summary>
    ''' 店舗の特売名称を gdtbTOKNM に読込み、一覧にする
    ''' </summary>
    Public Sub subMF_Index_Get_TokNM(ByVal strTenpo As String, ByVal cbo As ComboBox)
        ' Replaces gdtbTOKNM on every call. The text is reduced to its digits, so "00012 本店" gives
        ' store 12.
        gdtbTOKNM = fncGetTable("SELECT CD, NM FROM TOKNM WHERE KAISYA = @KAISYA AND TENPO = @TENPO ORDER BY CD",
                                gintIni会社, fncCheck_CInt(strTenpo))
        cbo.Items.Clear()
        For Each row As DataRow In gdtbTOKNM.Rows
            ' Names are listed with a three-digit code, so CD 5 shows as "005".
            cbo.Items.Add(Format(row.Item("CD"), "000") & " " & row.Item("NM").ToString)
        Next
    End Sub

End Module
