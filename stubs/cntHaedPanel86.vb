' Stand-in for the company's cntHaedPanel86 screen header control library, written for this program.
' 800x600 画面用ヘッダー（動作は cntHeadPanel と同じ）
Namespace cntHaedPanel86

    Public Class cntHeadPanel86
        Inherits cntHaedPanel.cntHeadPanel
    End Class

End Namespace
