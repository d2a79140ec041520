' Stand-in for the company's product master library (clsSYOHN), written for this program:
' reads one product of a company and store from the SYOHN table.
Namespace clsSYOHN

    Public Class mclsSYOHN

        Public Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mstrNM As String
            Dim mintBUMON As Integer
            Dim mintURITAX As Integer
            Dim mdecDKIN As Decimal
            Dim mdecUKIN As Decimal
            Dim mdecDKINS As Decimal
            Dim mdecUKINS As Decimal
            Dim mdecTEIKA As Decimal
            Dim mintMIX As Integer
            Dim mintDELDATE As Integer
        End Structure

        Public mudtSYOHN() As Data
        Private mobjCommDB As clsCommDB.mclsCommDB

        Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
            mobjCommDB = objCommDB
        End Sub

        ''' <summary>
        ''' mudtSYOHN(0) のキーで商品を読込む（無ければ False）
        ''' </summary>
        Public Function fnc商品_get() As Boolean
            Using cmd As IDbCommand = mobjCommDB.mcnnMate.CreateCommand()
                cmd.CommandText = "SELECT NM, BUMON, URITAX, DKIN, UKIN, DKINS, UKINS, TEIKA, MIX, DELDATE FROM SYOHN" &
                                  " WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND CD = @CD"
                subParam(cmd, "KAISYA", mudtSYOHN(0).mintKAISYA)
                subParam(cmd, "TENPO", mudtSYOHN(0).mintTENPO)
                subParam(cmd, "CD", mudtSYOHN(0).mlngCD)
                Using rdr As IDataReader = cmd.ExecuteReader()
                    If Not rdr.Read() Then Return False
                    With mudtSYOHN(0)
                        .mstrNM = rdr.GetString(0)
                        .mintBUMON = rdr.GetInt32(1)
                        .mintURITAX = rdr.GetInt32(2)
                        .mdecDKIN = rdr.GetDecimal(3)
                        .mdecUKIN = rdr.GetDecimal(4)
                        .mdecDKINS = rdr.GetDecimal(5)
                        .mdecUKINS = rdr.GetDecimal(6)
                        .mdecTEIKA = rdr.GetDecimal(7)
                        .mintMIX = rdr.GetInt32(8)
                        .mintDELDATE = rdr.GetInt32(9)
                    End With
                End Using
            End Using
            Return True
        End Function

        Friend Shared Sub subParam(ByVal cmd As IDbCommand, ByVal strName As String, ByVal objValue As Object)
            Dim prm As IDbDataParameter = cmd.CreateParameter()
            prm.ParameterName = strName
            prm.Value = objValue
            cmd.Parameters.Add(prm)
        End Sub

    End Class

End Namespace
