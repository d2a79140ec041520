' Stand-in for the company's common database library (clsCommDB), written for this program.
' The Oracle server is replaced by PostgreSQL through Npgsql; the connection string and the
' common settings come from INI\共通設定.xml beside the program.
Imports System.IO
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>
    ''' 共通設定（INI\共通設定.xml）
    ''' </summary>
    Public Class XmlIni
        Public XmlDB接続 As String
        Public Xml会社 As String
        Public Xml会社名 As String
        Public Xml店舗 As String
        Public Xml処理店舗 As String          '99999 : 店舗固定なし
        Public Xml端末 As String
        Public Xml担当者 As String
        Public Xml担当Level As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlSuperPassWord As String
        Public Xml値引限度 As String          '売価の下限（定価・売単価の %）
        Public Xml値引端数処理 As String      '0:切捨て 1:四捨五入 2:切上げ
        Public Xml端数処理 As String
        Public Xml定価税抜 As String          '1 : 定価は税抜
        Public Xml消費税率 As String
        Public Xml商品店舗Lock As String
        Public Xml特売対象外追加 As String    '1 : 特売対象外を入力可
    End Class

    Public Class mclsCommDB

        Public mcnnMate As Common.DbConnection
        Public Xml初期設定 As XmlIni

        Private mstrFile As String = Path.Combine(Application.StartupPath, "INI", "共通設定.xml")

        Public Sub New()
            Using sr As New StreamReader(mstrFile, Text.Encoding.UTF8)
                Xml初期設定 = CType(New XmlSerializer(GetType(XmlIni)).Deserialize(sr), XmlIni)
            End Using
            mcnnMate = New Npgsql.NpgsqlConnection(Xml初期設定.XmlDB接続)
        End Sub

        ''' <summary>
        ''' 共通終了：設定を書き戻す
        ''' </summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(mstrFile, False, Text.Encoding.UTF8)
                Dim ns As New XmlSerializerNamespaces
                ns.Add("", "")
                Call New XmlSerializer(GetType(XmlIni)).Serialize(sw, Xml初期設定, ns)
            End Using
        End Sub

    End Class

End Namespace
