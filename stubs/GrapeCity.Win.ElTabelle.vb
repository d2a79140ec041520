' 商用グリッド部品（プログラムが使う複数行シート）の代用品。
' WinForms の DataGridView を継承して作り、プログラムが使うメンバーだけを持つ。
' 描画と文字の入力は DataGridView に任せ、アクティブセルの管理と LeaveCell / EnterEdit /
' CellNotify の発生はこのクラスが自前で行う。DataGridView の CurrentCell は、DataGridView の
' イベント中に変えると例外になるため、BeginInvoke で後から合わせる。

Imports System.Collections
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle.InputMan
    ' Imports を通すためだけの置き場
    Friend NotInheritable Class clsPlaceholder
    End Class
End Namespace

Namespace GrapeCity.Win.ElTabelle

    Public Enum EditType
        Quick = 0
        Normal = 1
        [ReadOnly] = 2      ' 全セル入力不可
    End Enum

    Public Enum DirectionMode
        None = 0
        Normal = 1
    End Enum

    Public Enum MKeyAction   ' KeyAction と Shortcuts の動作（-1 など定義外の値は何もしない）
        UpCell = 1
        DownCell = 2
        SelectLastRow = 3       ' 最終行の同じ列
        SelectLastColumn = 4    ' 行の最後の入力セル（チェック以外）
        PreviousCell = 16       ' 前の入れるセル
        NextCell = 18           ' 次の入れるセル
        NextInputCell = 22      ' 次の入力セル（チェック以外）。行末なら次の行、最終行では動かない
    End Enum

    Friend Enum CellKind
        Number      ' 入力可（数字と . -）
        Text        ' 入力可
        Label       ' 表示のみ
        Check       ' チェックボックス
    End Enum

    ' 列の並び。文字列 "key:見出し:幅:種類;..." から作る（種類 = Number/Text/Label/Check）
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Friend ReadOnly mlstKey As New List(Of String)
        Friend ReadOnly mlstCaption As New List(Of String)
        Friend ReadOnly mlstWidth As New List(Of Integer)
        Friend ReadOnly mlstKind As New List(Of CellKind)
        Public Sub New(strLayout As String)
            For Each strItem As String In strLayout.Split(";"c)
                If strItem.Trim() = "" Then Continue For
                Dim strPart() As String = strItem.Split(":"c)
                If strPart.Length <> 4 Then Throw New FormatException("列の書式が違います: " & strItem.Trim())
                mlstKey.Add(strPart(0).Trim())
                mlstCaption.Add(strPart(1).Trim())
                mlstWidth.Add(Integer.Parse(strPart(2).Trim(), CultureInfo.InvariantCulture))
                mlstKind.Add(CType([Enum].Parse(GetType(CellKind), strPart(3).Trim(), True), CellKind))
            Next
        End Sub
        Public Overrides Function ToString() As String
            Dim lstItem As New List(Of String)
            For i As Integer = 0 To mlstKey.Count - 1
                lstItem.Add(String.Join(":", mlstKey(i), mlstCaption(i), mlstWidth(i).ToString(CultureInfo.InvariantCulture), mlstKind(i).ToString()))
            Next
            Return String.Join(";", lstItem)
        End Function
    End Class

    Public Class TemplateDataConverter   ' resx の文字列 ⇔ TemplateData
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse MyBase.CanConvertTo(context, destinationType)
        End Function
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is TemplateData Then Return value.ToString()
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

    '---- イベント引数 ----

    Public Class MPosition
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(intRow As Integer, intColumn As Integer)
            Row = intRow
            Column = intColumn
        End Sub
    End Class

    Public Class MCellNotifyEventArgs   ' Name = 11 : チェックセルのクリック
        Inherits EventArgs
        Public ReadOnly Property Name As Integer
        Public ReadOnly Property Position As MPosition
        Public Sub New(intName As Integer, intRow As Integer, intColumn As Integer)
            Name = intName
            Position = New MPosition(intRow, intColumn)
        End Sub
    End Class

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    Public Class MLeaveCellEventArgs   ' Cancel = True でセルを離れない
        Inherits CancelEventArgs
    End Class

    '---- セル・見出しなどの窓口 ----

    Public Class MCell   ' sheet(行, key) のセル
        Private ReadOnly mobjSheet As MultiRowSheet
        Private ReadOnly mintRow As Integer
        Private ReadOnly mintCol As Integer
        Friend Sub New(objSheet As MultiRowSheet, intRow As Integer, intCol As Integer)
            mobjSheet = objSheet
            mintRow = intRow
            mintCol = intCol
        End Sub
        Public Property Value As Object   ' 値（空は Nothing、チェックセルは Boolean）
            Get
                Return mobjSheet.fncGetValue(mintRow, mintCol)
            End Get
            Set(objValue As Object)
                mobjSheet.subSetValue(mintRow, mintCol, objValue)
            End Set
        End Property
        Public Property CanActivate As Boolean   ' False のセルには入れない（既定は Label 列だけ False）
            Get
                Dim objCell As DataGridViewCell = mobjSheet.fncCell(mintRow, mintCol)
                If objCell Is Nothing Then Return False
                If TypeOf objCell.Tag Is Boolean Then Return CBool(objCell.Tag)
                Return mobjSheet.fncKind(mintCol) <> CellKind.Label
            End Get
            Set(blnValue As Boolean)
                Dim objCell As DataGridViewCell = mobjSheet.fncCell(mintRow, mintCol)
                If objCell IsNot Nothing Then objCell.Tag = blnValue
            End Set
        End Property
    End Class

    Public Class MActiveCell
        Friend mobjSheet As MultiRowSheet
        Public Property Text As String   ' 編集中は入力中の文字、それ以外はセルの値の文字
            Get
                Return mobjSheet.fncGetActiveText()
            End Get
            Set(strValue As String)
                mobjSheet.subSetActiveText(strValue)
            End Set
        End Property
    End Class

    Public Class MHeader   ' 列見出し・行見出しの 1 つ（範囲外なら何もしない）
        Private ReadOnly mobjCell As DataGridViewHeaderCell
        Friend Sub New(objCell As DataGridViewHeaderCell)
            mobjCell = objCell
        End Sub
        Public Property Caption As String
            Get
                If mobjCell Is Nothing OrElse mobjCell.Value Is Nothing Then Return ""
                Return mobjCell.Value.ToString()
            End Get
            Set(strValue As String)
                If mobjCell Is Nothing Then Return
                mobjCell.Value = strValue
                If mobjCell.DataGridView IsNot Nothing Then mobjCell.DataGridView.Invalidate()
            End Set
        End Property
        Public Property Value As Object
            Get
                Return Caption
            End Get
            Set(objValue As Object)
                Caption = If(objValue Is Nothing, "", objValue.ToString())
            End Set
        End Property
        Public ReadOnly Property Size As Size
            Get
                If mobjCell Is Nothing Then Return Size.Empty
                If TypeOf mobjCell Is DataGridViewColumnHeaderCell Then Return New Size(mobjCell.OwningColumn.Width, mobjCell.DataGridView.ColumnHeadersHeight)
                Return New Size(mobjCell.DataGridView.RowHeadersWidth, mobjCell.OwningRow.Height)
            End Get
        End Property
    End Class

    Public Class MColumnHeaders
        Friend mobjSheet As MultiRowSheet
        Public Property AllowResize As DirectionMode = DirectionMode.Normal
        Default Public ReadOnly Property Item(intCol As Integer, intRow As Integer) As MHeader   ' (列, 見出し行) の列見出し
            Get
                If intCol < 0 OrElse intCol >= mobjSheet.ColumnCount Then Return New MHeader(Nothing)
                Return New MHeader(mobjSheet.Columns(intCol).HeaderCell)
            End Get
        End Property
    End Class

    Public Class MRowHeaders
        Friend mobjSheet As MultiRowSheet
        Public Property AllowResize As DirectionMode = DirectionMode.Normal
        Public Property MaxMHeaders As Integer
        Public Function GetColumnWidth(intIndex As Integer) As Integer   ' 行見出しの幅
            Return mobjSheet.RowHeadersWidth
        End Function
        Default Public ReadOnly Property Item(intRow As Integer, intCol As Integer, intSubRow As Integer) As MHeader   ' (行, 見出し列, 見出し行) の行見出し
            Get
                If intRow < 0 OrElse intRow >= mobjSheet.MaxMRows Then Return New MHeader(Nothing)
                Return New MHeader(mobjSheet.Rows(intRow).HeaderCell)
            End Get
        End Property
    End Class

    Public Class MRowFooters
        Public Property MaxMFooters As Integer
    End Class

    Public Class MShortcuts
        Friend ReadOnly mdicAction As New Dictionary(Of Keys, List(Of Integer))
        Public Sub Add(enmKey As Keys, objActions As IEnumerable)   ' キーに動作（MKeyAction() / Integer()）を割り当てる。-1 は何もしない（キーを捨てる）
            Dim lstAction As New List(Of Integer)
            For Each objItem As Object In objActions
                lstAction.Add(Convert.ToInt32(objItem, CultureInfo.InvariantCulture))
            Next
            mdicAction(enmKey) = lstAction
        End Sub
    End Class

    Public Class MultiRowSheet   ' 複数行シート（ここでは 1 レコード = 1 行）
        Inherits DataGridView
        Public Event CellNotify As EventHandler(Of MCellNotifyEventArgs)
        Public Event EnterEdit As EventHandler(Of MEnterEditEventArgs)
        Public Event LeaveCell As EventHandler(Of MLeaveCellEventArgs)
        Private mobjData As TemplateData
        Private mintRow As Integer = -1         ' アクティブセル（自前の記録）
        Private mintCol As Integer = 0
        Private mintEditType As Integer = EditType.Normal
        Private mblnApplyPending As Boolean     ' CurrentCell の反映待ち
        Private mblnApplying As Boolean         ' 自前で CurrentCell を変えている最中
        Private mblnKeyDone As Boolean          ' ProcessCmdKey で KeyDown を発生済み
        Private mblnForward As Boolean          ' シート宛てのキーを編集用 TextBox へ送っている最中
        Private mblnInside As Boolean           ' フォーカスがシート（編集用 TextBox を含む）にある
        Private mblnValidated As Boolean        ' Validated イベントの最中
        Private mblnRefocus As Boolean          ' その最中にシートへ Focus() された
        Public ReadOnly Property ActiveCell As MActiveCell
        Public ReadOnly Property ColumnHeaders As MColumnHeaders
        Public ReadOnly Property RowHeaders As MRowHeaders
        Public ReadOnly Property RowFooters As New MRowFooters
        Public ReadOnly Property Shortcuts As New MShortcuts
        Public Property KeepHighlighted As Boolean
        Public Property HighlightEditText As Boolean         ' 編集開始時に全選択
        Public Property ExitOnArrows As Boolean              ' 編集中も ←→ でセルを移る
        Public Sub New()
            ActiveCell = New MActiveCell With {.mobjSheet = Me}
            ColumnHeaders = New MColumnHeaders With {.mobjSheet = Me}
            RowHeaders = New MRowHeaders With {.mobjSheet = Me}
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
            EditMode = DataGridViewEditMode.EditProgrammatically
        End Sub

        '---- プロパティ ----
        Public Property Data As TemplateData   ' レイアウト。設定すると列を作り直す
            Get
                Return mobjData
            End Get
            Set(objValue As TemplateData)
                subEndEdit()
                Rows.Clear()
                Columns.Clear()
                mobjData = objValue
                mintRow = -1
                If objValue Is Nothing Then Return
                For i As Integer = 0 To objValue.mlstKey.Count - 1
                    Dim objCol As DataGridViewColumn = If(objValue.mlstKind(i) = CellKind.Check,
                        DirectCast(New DataGridViewCheckBoxColumn(), DataGridViewColumn), New DataGridViewTextBoxColumn())
                    objCol.ReadOnly = (objValue.mlstKind(i) = CellKind.Label OrElse objValue.mlstKind(i) = CellKind.Check)     ' チェックの切替はプログラム（CellNotify）が行う
                    objCol.Name = objValue.mlstKey(i)
                    objCol.HeaderText = objValue.mlstCaption(i)
                    objCol.Width = objValue.mlstWidth(i)
                    objCol.SortMode = DataGridViewColumnSortMode.NotSortable
                    Columns.Add(objCol)
                Next
                mintCol = Math.Max(fncFindCol(-1, 1, True), 0)
            End Set
        End Property
        Public Property MaxMRows As Integer   ' 行数。増やすと空行を足し、0 で全行を消す
            Get
                Return Rows.Count - If(AllowUserToAddRows, 1, 0)
            End Get
            Set(intValue As Integer)
                Dim intOld As Integer = MaxMRows
                intValue = Math.Max(intValue, 0)
                If intValue = intOld OrElse ColumnCount = 0 Then Return
                If intValue < intOld Then
                    If CurrentCell IsNot Nothing AndAlso CurrentCell.RowIndex >= intValue Then subEndEdit() : subSetCurrent(Nothing)
                    For i As Integer = intOld - 1 To intValue Step -1
                        Rows.RemoveAt(i)
                    Next
                    mintRow = Math.Min(mintRow, intValue - 1)
                Else
                    Rows.Add(intValue - intOld)
                    If mintRow < 0 Then mintRow = 0 : mintCol = Math.Max(fncFindCol(0, 1, True), 0)
                End If
                subApplyLater()
            End Set
        End Property
        Public Property EditType As EditType   ' 2（ReadOnly）で全セル入力不可、0/1 で入力可
            Get
                Return CType(mintEditType, EditType)
            End Get
            Set(enmValue As EditType)
                mintEditType = enmValue
                [ReadOnly] = (enmValue = ElTabelle.EditType.ReadOnly)
                If [ReadOnly] Then subCommit()
                subApplyLater()
            End Set
        End Property
        Public Property ActiveMRowIndex As Integer
            Get
                Return mintRow
            End Get
            Set(intValue As Integer)
                fncMoveTo(intValue, mintCol)
            End Set
        End Property
        Public Property ActiveCellKey As String
            Get
                If mintCol >= ColumnCount Then Return ""
                Return Columns(mintCol).Name
            End Get
            Set(strKey As String)
                Dim intCol As Integer = fncColIndex(strKey)
                If intCol < 0 Then Return
                If mintRow < 0 Then mintCol = intCol Else fncMoveTo(mintRow, intCol) ' 行が無いときは列だけ覚える
            End Set
        End Property
        Default Public Shadows ReadOnly Property Item(intRow As Integer, strKey As String) As MCell   ' (行, key) のセル
            Get
                Return New MCell(Me, intRow, fncColIndex(strKey))
            End Get
        End Property
        Public Property AllowUserToAddMRows As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(blnValue As Boolean)
                AllowUserToAddRows = blnValue
            End Set
        End Property
        Public Property AlternateMRowColor As Boolean        ' 行の背景色を MRowColorPattern で交互に
        Public Property MRowColorPattern As Color()
        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If MRowColorPattern Is Nothing OrElse MRowColorPattern.Length = 0 OrElse e.RowIndex < 0 Then Return
            e.CellStyle.BackColor = MRowColorPattern(If(AlternateMRowColor, e.RowIndex Mod MRowColorPattern.Length, 0))
        End Sub

        '---- 公開メソッド ----
        Public Sub Clear()   ' 全セルの値を空にする（行は残す）
            subEndEdit()
            For Each objRow As DataGridViewRow In Rows
                For Each objCell As DataGridViewCell In objRow.Cells
                    objCell.Value = Nothing
                Next
            Next
        End Sub
        Public Sub KeyAction(enmAction As MKeyAction)   ' キー操作と同じ移動をする
            If fncCell(mintRow, mintCol) Is Nothing Then Return
            Dim intRow As Integer = mintRow
            Dim intCol As Integer = mintCol
            Select Case enmAction
                Case MKeyAction.UpCell : intRow -= 1
                Case MKeyAction.DownCell : intRow += 1
                Case MKeyAction.SelectLastRow : intRow = MaxMRows - 1
                Case MKeyAction.SelectLastColumn : intCol = fncFindCol(mintRow, -1, True)
                Case MKeyAction.NextCell, MKeyAction.PreviousCell, MKeyAction.NextInputCell
                    ' 左から右、上の行から下の行への並びで次（前）の入れるセル。端では動かない
                    Dim intStep As Integer = If(enmAction = MKeyAction.PreviousCell, -1, 1)
                    Dim intPos As Integer = mintRow * ColumnCount + mintCol
                    Do
                        intPos += intStep
                        If intPos < 0 OrElse intPos >= MaxMRows * ColumnCount Then Return
                        intRow = intPos \ ColumnCount
                        intCol = intPos Mod ColumnCount
                    Loop Until fncCanActivate(intRow, intCol) AndAlso
                        Not (enmAction = MKeyAction.NextInputCell AndAlso fncKind(intCol) = CellKind.Check)
                Case Else
                    Return
            End Select
            fncMoveTo(intRow, intCol)
        End Sub

        '---- 内部処理 ----
        Friend Function fncKind(intCol As Integer) As CellKind
            If mobjData Is Nothing OrElse intCol < 0 OrElse intCol >= mobjData.mlstKind.Count Then Return CellKind.Label
            Return mobjData.mlstKind(intCol)
        End Function
        Friend Function fncCell(intRow As Integer, intCol As Integer) As DataGridViewCell
            If intRow < 0 OrElse intRow >= MaxMRows OrElse intCol < 0 OrElse intCol >= ColumnCount Then Return Nothing
            Return Rows(intRow).Cells(intCol)
        End Function
        Private Function fncColIndex(strKey As String) As Integer
            If strKey Is Nothing OrElse Not Columns.Contains(strKey) Then Return -1
            Return Columns(strKey).Index
        End Function
        ' 行 intRow で入れる列を探す（intStep = 1 で先頭から、-1 で末尾から）。blnNoCheck でチェック列を除く
        Private Function fncFindCol(intRow As Integer, intStep As Integer, blnNoCheck As Boolean) As Integer
            Dim intCol As Integer = If(intStep > 0, 0, ColumnCount - 1)
            Do While intCol >= 0 AndAlso intCol < ColumnCount
                If (intRow < 0 AndAlso fncKind(intCol) <> CellKind.Label OrElse fncCanActivate(intRow, intCol)) AndAlso
                    Not (blnNoCheck AndAlso fncKind(intCol) = CellKind.Check) Then Return intCol
                intCol += intStep
            Loop
            Return -1
        End Function
        Private Function fncCanActivate(intRow As Integer, intCol As Integer) As Boolean
            Return mintEditType <> EditType.ReadOnly AndAlso New MCell(Me, intRow, intCol).CanActivate
        End Function
        Private Function fncEditing() As Boolean   ' DataGridView がアクティブセルを編集中か
            Return IsCurrentCellInEditMode AndAlso EditingControl IsNot Nothing AndAlso
                CurrentCell.RowIndex = mintRow AndAlso CurrentCell.ColumnIndex = mintCol
        End Function
        Friend Function fncGetValue(intRow As Integer, intCol As Integer) As Object
            Dim objCell As DataGridViewCell = fncCell(intRow, intCol)
            If objCell Is Nothing OrElse TypeOf objCell.Value Is DBNull Then Return Nothing
            ' 入力中のアクティブセルは入力中の文字（LeaveCell の中の重複チェックはこれを見る）
            If intRow = mintRow AndAlso intCol = mintCol AndAlso fncEditing() Then Return If(EditingControl.Text = "", Nothing, EditingControl.Text)
            Return objCell.Value
        End Function
        Friend Sub subSetValue(intRow As Integer, intCol As Integer, objValue As Object)
            Dim objCell As DataGridViewCell = fncCell(intRow, intCol)
            If objCell Is Nothing Then Return
            If TypeOf objValue Is DBNull OrElse (TypeOf objValue Is String AndAlso CStr(objValue) = "") Then objValue = Nothing
            If objValue IsNot Nothing AndAlso fncKind(intCol) = CellKind.Check Then
                ' チェックセルは Boolean で持つ（True/False/1/0 を受ける）
                objValue = If(TypeOf objValue Is String, String.Equals(CStr(objValue), "True", StringComparison.OrdinalIgnoreCase) OrElse
                    Conversion.Val(objValue) <> 0, Convert.ToBoolean(objValue, CultureInfo.InvariantCulture))
            End If
            objCell.Value = objValue
            If intRow = mintRow AndAlso intCol = mintCol AndAlso fncEditing() Then EditingControl.Text = Convert.ToString(objValue, CultureInfo.CurrentCulture)
        End Sub
        Friend Function fncGetActiveText() As String   ' 数値セルは空でも "0"
            Dim strText As String = Convert.ToString(fncGetValue(mintRow, mintCol), CultureInfo.CurrentCulture)
            If strText = "" AndAlso fncKind(mintCol) = CellKind.Number Then Return "0"
            Return strText
        End Function
        Friend Sub subSetActiveText(strValue As String)
            If fncEditing() Then EditingControl.Text = strValue Else subSetValue(mintRow, mintCol, strValue)
        End Sub
        Private Sub subCommit()   ' 入力中の文字をセルの値にして編集を閉じる
            If Not fncEditing() Then Return
            Dim strText As String = EditingControl.Text
            subEndEdit()
            subSetValue(mintRow, mintCol, strText)
        End Sub
        ' 編集を閉じる。閉じた TextBox から他のコントロールへフォーカスが逃げないよう先にシートへ移す
        ' （モーダル画面から戻った直後は、フォームが非アクティブでも ActiveControl が TextBox のまま）
        Private Sub subEndEdit()
            If EditingControl Is Nothing Then Return
            Dim objForm As Form = FindForm()
            If mblnInside AndAlso (EditingControl.ContainsFocus OrElse (objForm IsNot Nothing AndAlso objForm.ActiveControl Is EditingControl)) Then Focus()
            CancelEdit()
        End Sub
        Private Function fncMoveTo(intRow As Integer, intCol As Integer) As Boolean   ' アクティブセルを移す。LeaveCell（取消可）→ 確定 → 移動 → EnterEdit
            If intRow = mintRow AndAlso intCol = mintCol Then Return True
            If Not fncCanActivate(intRow, intCol) Then Return False
            If fncCell(mintRow, mintCol) IsNot Nothing Then
                Dim objLeave As New MLeaveCellEventArgs()
                RaiseEvent LeaveCell(Me, objLeave)
                If objLeave.Cancel Then subApplyLater() : Return False
                subCommit()
                If Not fncCanActivate(intRow, intCol) Then Return False   ' LeaveCell 中に行が減った
            End If
            mintRow = intRow
            mintCol = intCol
            subApplyLater()
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs())
            Return True
        End Function
        Private Sub subApplyLater()   ' DataGridView の CurrentCell・編集・フォーカスを後で合わせる
            If mblnApplyPending OrElse Not IsHandleCreated Then Return
            mblnApplyPending = True
            BeginInvoke(New MethodInvoker(AddressOf subApply))
        End Sub
        Private Sub subApply()
            mblnApplyPending = False
            Try
                Dim objCell As DataGridViewCell = fncCell(mintRow, mintCol)
                If objCell Is Nothing OrElse Not mblnInside Then
                    subCommit()              ' シートを離れていれば編集を閉じる
                    If objCell IsNot Nothing Then subSetCurrent(objCell)
                    Return
                End If
                If CurrentCell IsNot objCell Then subEndEdit() : subSetCurrent(objCell)
                If Not objCell.Selected Then ClearSelection() : objCell.Selected = True ' クリックで選ばれた他のセルの強調を戻す
                If fncCanActivate(mintRow, mintCol) AndAlso Not objCell.ReadOnly AndAlso Not IsCurrentCellInEditMode Then BeginEdit(HighlightEditText)
                ' フォーカスを編集用 TextBox（無ければシート）へ（Mono はモーダル画面を閉じた後に戻さないことがある）
                Dim objFocus As Control = If(EditingControl, DirectCast(Me, Control))
                If Not objFocus.Focused AndAlso Not fncModalOpen() Then objFocus.Focus()
            Catch ex As InvalidOperationException
                ' DataGridView の処理中なら次の機会に合わせる
            End Try
        End Sub
        Private Function fncModalOpen() As Boolean
            For Each objForm As Form In Application.OpenForms
                If objForm.Modal AndAlso objForm IsNot FindForm() Then Return True
            Next
            Return False
        End Function
        Private Sub subSetCurrent(objCell As DataGridViewCell)
            mblnApplying = True
            Try
                CurrentCell = objCell
            Finally
                mblnApplying = False
            End Try
        End Sub

        '---- DataGridView の動作の置き換え ----
        ' DataGridView 自身によるセル移動は止める（移動は fncMoveTo → subApply だけ）
        Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer,
                setAnchorCellAddress As Boolean, validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
            If Not mblnApplying AndAlso columnIndex >= 0 AndAlso rowIndex >= 0 Then Return False
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function
        Protected Overrides Sub OnCellValidating(e As DataGridViewCellValidatingEventArgs)   ' DataGridView 自身による値の確定は止める（確定は subCommit だけ）
            e.Cancel = True
        End Sub
        ' Mono の DataGridView は入力中のキーを親（フォームの KeyPreview）へ回さないため、ここで回す
        ' （回した後は DataGridView に渡さない：編集が閉じていると親へもう一度回す）
        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
            If Not mblnForward AndAlso EditingControl IsNot Nothing AndAlso m.HWnd = EditingControl.Handle AndAlso Parent IsNot Nothing Then
                Dim objArgs() As Object = {m}
                Return CBool(GetType(Control).GetMethod("ProcessKeyPreview", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Parent, objArgs))
            End If
            Return MyBase.ProcessKeyPreview(m)
        End Function
        ' シート宛てのキーは Mono がこの中で編集用 TextBox へも送る。フォームへは回し済みなので、その間は回さない
        Protected Overrides Function ProcessKeyEventArgs(ByRef m As Message) As Boolean
            mblnForward = True
            Try
                Return MyBase.ProcessKeyEventArgs(m)
            Finally
                mblnForward = False
            End Try
        End Function
        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean   ' DataGridView 独自のキー処理はしない（ProcessCmdKey で処理する）
            Return e.Handled
        End Function
        ' シートと編集用 TextBox のキーをここで受け、KeyDown → Shortcuts → 移動 の順に処理する
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If msg.Msg <> &H100 AndAlso msg.Msg <> &H104 Then Return MyBase.ProcessCmdKey(msg, keyData) ' WM_KEYDOWN / WM_SYSKEYDOWN 以外
            Dim objArgs As New KeyEventArgs(keyData)
            mblnKeyDone = (msg.HWnd = Handle)      ' シート宛てなら後で来る OnKeyDown は捨てる
            MyBase.OnKeyDown(objArgs)              ' KeyDown イベント
            If objArgs.Handled OrElse fncDoKey(keyData) Then
                mblnKeyDone = False
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If mblnKeyDone Then mblnKeyDone = False Else MyBase.OnKeyDown(e)
        End Sub
        Private Function fncDoKey(keyData As Keys) As Boolean
            If Shortcuts.mdicAction.ContainsKey(keyData) Then
                For Each intAction As Integer In Shortcuts.mdicAction(keyData)
                    KeyAction(CType(intAction, MKeyAction))
                Next
                Return True
            End If
            Select Case keyData
                Case Keys.Up : KeyAction(MKeyAction.UpCell)
                Case Keys.Down : KeyAction(MKeyAction.DownCell)
                Case Keys.Left, Keys.Right
                    If IsCurrentCellInEditMode AndAlso Not ExitOnArrows Then Return False
                    KeyAction(If(keyData = Keys.Left, MKeyAction.PreviousCell, MKeyAction.NextCell))
                Case Keys.Tab, Keys.Enter : KeyAction(MKeyAction.NextCell)
                Case Keys.Shift Or Keys.Tab : KeyAction(MKeyAction.PreviousCell)
                Case Else : Return False
            End Select
            Return True
        End Function
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)   ' 入力セルのクリックで移動（チェックセルは OnCellMouseClick で）
            Dim objHit As HitTestInfo = HitTest(e.X, e.Y)
            If e.Button = MouseButtons.Left AndAlso objHit.Type = DataGridViewHitTestType.Cell AndAlso
                    fncKind(objHit.ColumnIndex) <> CellKind.Check Then fncMoveTo(objHit.RowIndex, objHit.ColumnIndex)
            MyBase.OnMouseDown(e)      ' MouseDown イベント。DataGridView 側の確定と移動は上の 2 つの Overrides で止まる
            subApplyLater()
        End Sub
        Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)   ' チェックセルのクリック：セルを移ってから CellNotify(11)。値の切替はしない
            MyBase.OnCellMouseClick(e)
            If e.Button <> MouseButtons.Left OrElse fncKind(e.ColumnIndex) <> CellKind.Check OrElse
                    Not fncCanActivate(e.RowIndex, e.ColumnIndex) Then Return
            If Not fncMoveTo(e.RowIndex, e.ColumnIndex) Then Return
            RaiseEvent CellNotify(Me, New MCellNotifyEventArgs(11, e.RowIndex, e.ColumnIndex))
        End Sub
        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If mblnValidated Then mblnRefocus = True
            If mblnInside Then Return      ' Mono はシートから編集用 TextBox へ移るときにも Enter を起こす
            mblnInside = True
            If fncCanActivate(mintRow, mintCol) Then subApplyLater() : RaiseEvent EnterEdit(Me, New MEnterEditEventArgs())
        End Sub
        Protected Overrides Sub OnLeave(e As EventArgs)   ' シートを離れるときは LeaveCell なしで確定する
            mblnInside = False
            subCommit()
            MyBase.OnLeave(e)
        End Sub
        ' Validated の中でシートへ Focus() されたら、フォーカス移動が済んだ後でもう一度シートへ
        ' （Mono は Validated の後も元の移動を続けるため）
        Protected Overrides Sub OnValidated(e As EventArgs)
            mblnValidated = True
            mblnRefocus = False
            MyBase.OnValidated(e)
            mblnValidated = False
            If mblnRefocus Then BeginInvoke(New MethodInvoker(Sub() If Not ContainsFocus AndAlso Not fncModalOpen() Then Focus()))
        End Sub
        ' 編集用 TextBox：数値セルは数字と . - だけ、ダブルクリックはシートの DoubleClick へ回す
        Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            RemoveHandler e.Control.KeyPress, AddressOf subEditKeyPress
            AddHandler e.Control.KeyPress, AddressOf subEditKeyPress
            RemoveHandler e.Control.DoubleClick, AddressOf subEditDoubleClick
            AddHandler e.Control.DoubleClick, AddressOf subEditDoubleClick
        End Sub
        Private Sub subEditKeyPress(sender As Object, e As KeyPressEventArgs)
            If fncKind(mintCol) = CellKind.Number AndAlso Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse
                    e.KeyChar = "."c OrElse e.KeyChar = "-"c) Then e.Handled = True
        End Sub
        Private Sub subEditDoubleClick(sender As Object, e As EventArgs)
            OnDoubleClick(e)
        End Sub
    End Class
End Namespace