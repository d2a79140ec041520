Option Explicit On

''' <summary>
''' 担当者（TANTO）
''' </summary>
Public Class clsTANTO

    Public mintKAISYA As Integer
    Public mlngCD As Long
    Public mstrTANTO_Name As String
    Public mintPassWord As Integer
    Public mintLevel As Integer

    ''' <summary>
    ''' 担当者の存在チェック（名称・パスワード・レベルを取得）
    ''' </summary>
    Public Function fncTANTO_Check() As Boolean
        ' The company and staff code fields must be set first, because they fill the two
        ' parameters in that order.
        Dim dtb As DataTable = fncGetTable("SELECT NM, PASSWORD, LEVEL FROM TANTO WHERE KAISYA = @KAISYA AND CD = @CD",
                                           mintKAISYA, mlngCD)
        ' When no row matches, the name, password and level keep whatever values they held before.
        If dtb.Rows.Count = 0 Then Return False
        mstrTANTO_Name = dtb.Rows(0).Item("NM").ToString
        ' The stored password is converted to an integer. A value of 0 is treated by the form as
        ' no password required.
        mintPassWord = CInt(dtb.Rows(0).Item("PASSWORD"))
        mintLevel = CInt(dtb.Rows(0).Item("LEVEL"))
        Return True
    End Function

End Class
