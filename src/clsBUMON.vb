Option Explicit On

''' <summary>
''' 部門（BUMON）
''' </summary>
Public Class clsBUMON

    Public Structure Data
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        Dim mintURITAX As Integer
    End Structure

    ''' <summary>
    ''' Only element 0 is read or written by fnc部門_get. The caller must allocate the array and set
    ''' its company and department codes before calling.
    ''' </summary>
    Public mudtBUMON() As Data

    ''' <summary>
    ''' mudtBUMON(0) のキーで売上税区分を読込む（無ければ False）
    ''' </summary>
    Public Function fnc部門_get() As Boolean
        Dim dtb As DataTable = fncGetTable("SELECT URITAX FROM BUMON WHERE KAISYA = @KAISYA AND CD = @CD",
                                           mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
        If dtb.Rows.Count = 0 Then Return False
        ' On a match only URITAX is overwritten. The key fields keep the values the caller set.
        mudtBUMON(0).mintURITAX = CInt(dtb.Rows(0).Item("URITAX"))
        Return True
    End Function

End Class
