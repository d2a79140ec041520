Option Explicit On

''' <summary>
''' 特売名称（TOKNM）
''' </summary>
Public Class clsTOKNM

    Public Structure Data
        Dim mintKAISYA As Integer
        Dim mintTENPO As Integer
        Dim mintCD As Integer
        Dim mstrNM As String
        Dim mintSTRDATE As Integer
        Dim mintENDDATE As Integer
        Dim mintSTRTIME As Integer
        Dim mintENDTIME As Integer
    End Structure

    ''' <summary>
    ''' Only element 0 is used. The caller allocates the array and sets company, store and sale code
    ''' before calling fnc特売名_get.
    ''' </summary>
    Public mudtTOKNM() As Data

    ''' <summary>
    ''' mudtTOKNM(0) のキーで読込む（無ければ False）
    ''' </summary>
    Public Function fnc特売名_get() As Boolean
        ' With on an array element works on the element itself, so the assignments below update
        ' mudtTOKNM(0) in place.
        With mudtTOKNM(0)
            Dim dtb As DataTable = fncGetTable("SELECT NM, STRDATE, ENDDATE, STRTIME, ENDTIME FROM TOKNM" &
                                               " WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD", .mintKAISYA, .mintTENPO, .mintCD)
            ' If no row exists, the name, dates and times keep their earlier values.
            If dtb.Rows.Count = 0 Then Return False
            Dim row As DataRow = dtb.Rows(0)
            .mstrNM = row.Item("NM").ToString
            .mintSTRDATE = CInt(row.Item("STRDATE"))
            .mintENDDATE = CInt(row.Item("ENDDATE"))
            .mintSTRTIME = CInt(row.Item("STRTIME"))
            .mintENDTIME = CInt(row.Item("ENDTIME"))
        End With
        Return True
    End Function

End Class
