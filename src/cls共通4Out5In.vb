Option Explicit On

''' <summary>
''' 端数処理（mintInType 0:切捨て 1:四捨五入 2:切上げ、mintInKETA 小数桁）
''' </summary>
Public Class cls共通4Out5In

    Public mdecInData As Decimal
    Public mintInType As Integer
    Public mintInKETA As Integer
    Public mdecOutData As Decimal

    Public Sub sub4Out5In()
        ' Scales by 10 to the power of the decimal count. For example, 0 places gives 1 and 2
        ' places gives 100.
        Dim decKeta As Decimal = CDec(10 ^ mintInKETA)
        ' The absolute value is rounded and the sign restored afterwards, so negative values round
        ' symmetrically. For example, -2.5 with type 1 gives -3.
        Dim decWk As Decimal = Math.Abs(mdecInData) * decKeta
        Select Case mintInType
            Case 0
                decWk = Math.Floor(decWk)
            Case 2
                decWk = Math.Ceiling(decWk)
            Case Else
                decWk = Math.Floor(decWk + 0.5D)
        End Select
        mdecOutData = Math.Sign(mdecInData) * decWk / decKeta
    End Sub

End Class
