' Stand-in for the company's cntFkeyPanel86 function-key bar library, written for this program.
' 800x600 画面用ファンクションキー（動作は cntFkeyPanel と同じ）
Namespace cntFkeyPanel86

    Public Class cntFkeyPanel86
        Inherits cntFkeyPanel.cntFkeyPanel
    End Class

End Namespace
