' Stand-in for the company's cntHaedPanel screen header control library, written for this program.
' 画面ヘッダー（タイトル・会社名・バージョン・店舗/端末/担当者・日付）

Namespace cntHaedPanel

    Public Class cntHeadPanel
        Inherits UserControl

        Private Const cintMax As Integer = 19
        Private mstrNAME(cintMax) As String     '表示文字列 0:タイトル 1:会社名 2:Ver 3..9:項目
        Private mlblNAME(9) As Label            '表示ラベル lblNAME0..lblNAME9
        Private mlblDATE As Label

        Public Sub New()
            Me.SuspendLayout()
            For intI As Integer = 0 To cintMax
                mstrNAME(intI) = ""
            Next
            For intI As Integer = 0 To 9
                mlblNAME(intI) = New Label With {.Name = "lblNAME" & intI, .AutoSize = True, .UseMnemonic = False}
                Me.Controls.Add(mlblNAME(intI))
            Next
            mlblNAME(0).AutoSize = False
            mlblNAME(0).TextAlign = ContentAlignment.MiddleCenter
            mlblNAME(0).Font = New Font(Me.Font.FontFamily, 18.0!, FontStyle.Bold)
            mlblDATE = New Label With {.Name = "lblDATE", .AutoSize = True}
            Me.Controls.Add(mlblDATE)
            Me.Size = New Size(800, 80)
            Me.ResumeLayout(False)
            subLayout()
        End Sub

        ''' <summary>表示文字列（0 タイトル,1 会社名,2 Ver,3/4 店舗,5/6 端末,7/8/9 担当者）</summary>
        Public Property mcntHP_NAME(ByVal intI As Integer) As String
            Get
                Return mstrNAME(intI)
            End Get
            Set(value As String)
                mstrNAME(intI) = If(value, "")
            End Set
        End Property

        ''' <summary>初期化（全項目クリア）</summary>
        Public Sub mcntHP_Init()
            For intI As Integer = 0 To cintMax
                mstrNAME(intI) = ""
            Next
            mcntHP_Disp()
        End Sub

        ''' <summary>ラベルへ表示</summary>
        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 9
                mlblNAME(intI).Text = mstrNAME(intI)
            Next
            mlblDATE.Text = Date.Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
            subLayout()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            mlblNAME(0).Font = New Font(Me.Font.FontFamily, 18.0!, FontStyle.Bold)
            subLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)   '画面の拡大縮小の後にも並べ直す
            MyBase.OnLayout(e)
            subLayout()
        End Sub

        '配置：上段 会社名/タイトル/Ver・日付、下段 店舗・端末・担当者
        Private Sub subLayout()
            If mlblDATE Is Nothing Then Exit Sub
            Dim intW As Integer = Me.ClientSize.Width
            Dim intY2 As Integer = Math.Max(Me.ClientSize.Height - 26, 44)
            mlblNAME(1).Location = New Point(6, 6)
            mlblNAME(0).SetBounds(intW \ 5, 2, intW * 3 \ 5, 40)
            mlblNAME(2).Location = New Point(intW - mlblNAME(2).PreferredWidth - 6, 6)
            mlblDATE.Location = New Point(intW - mlblDATE.PreferredWidth - 6, intY2)
            Dim intX As Integer = intW \ 3          '左下は画面側の処理区分表示
            For intI As Integer = 3 To 9
                mlblNAME(intI).Location = New Point(intX, intY2)
                intX += mlblNAME(intI).PreferredWidth + If(intI Mod 2 = 0 AndAlso intI < 8, 24, 4)
            Next
        End Sub

    End Class

End Namespace
