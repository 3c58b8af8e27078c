' 代替部品 (stand-in): 明細グリッド MultiRowSheet — replaces the third-party multi-row grid control, not the original code.
' 1 MRow = DataGridView の 1 行。表示は DataGridView、値はセルの Tag、入力はセルに重ねた TextBox。
' セル移動はすべてこのクラスが行い、移動の前に LeaveCell (Cancel で留まる)、編集開始で EnterEdit を出す。
Imports System.ComponentModel

Namespace GrapeCity.Win.ElTabelle

    Public Class MultiRowSheet
        Inherits UserControl
        Implements ISupportInitialize

        Public Event CellNotify(sender As Object, e As MCellNotifyEventArgs)
        Public Event EnterEdit(sender As Object, e As MEnterEditEventArgs)
        Public Event LeaveCell(sender As Object, e As MLeaveCellEventArgs)

        Private ReadOnly mdgv As clsGrid
        Private WithEvents mtxtEdit As New TextBox
        Private mtmpData As New TemplateData("")
        Private mintRow As Integer = -1          ' アクティブセル (-1 = なし)
        Private mintCol As Integer = -1
        Private mblnEdit As Boolean              ' 編集中 (EnterEdit 済み)
        Private mblnText As Boolean              ' TextBox で編集中
        Private menmEdit As EditType = EditType.ReadWrite
        Private mblnAlt As Boolean
        Private mcolPattern() As Color = {}

        Public ReadOnly Property RowHeaders As MRowHeaders
        Public ReadOnly Property RowFooters As New MRowFooters
        Public ReadOnly Property ColumnHeaders As New MColumnHeaders
        Public ReadOnly Property Shortcuts As New MShortcuts
        Public Property HighlightEditText As Boolean       ' True: 編集開始で全選択
        Public Property KeepHighlighted As Boolean = True  ' 以下 3 つは保持のみ
        Public Property ExitOnArrows As Boolean = True
        Public Property AllowUserToAddMRows As Boolean

        Public Sub New()
            mdgv = New clsGrid(Me) With {
                .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
                .AllowUserToResizeColumns = False, .MultiSelect = False,
                .SelectionMode = DataGridViewSelectionMode.CellSelect,
                .EditMode = DataGridViewEditMode.EditProgrammatically, .RowHeadersWidth = 44,
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing,
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                .BackgroundColor = SystemColors.Window}
            mtxtEdit.BorderStyle = BorderStyle.None
            mtxtEdit.AutoSize = False
            mtxtEdit.Visible = False
            mdgv.Controls.Add(mtxtEdit)
            Controls.Add(mdgv)
            RowHeaders = New MRowHeaders(mdgv)
            AddHandler mdgv.Scroll, Sub() If mblnText Then subPlaceEdit()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' テンプレート: 列を作り直す (行は無くなる)
        Public Property Data As TemplateData
            Get
                Return mtmpData
            End Get
            Set(value As TemplateData)
                mtmpData = If(value, New TemplateData(""))
                subEndEdit(False)
                mintRow = -1
                mintCol = -1
                mdgv.Rows.Clear()
                mdgv.Columns.Clear()
                For Each strF() As String In mtmpData.mlstCell
                    Dim col As DataGridViewColumn
                    If strF(3).Contains("C") Then col = New DataGridViewCheckBoxColumn Else col = New DataGridViewTextBoxColumn
                    col.Name = strF(0)
                    col.HeaderText = strF(1)
                    col.Width = If(Val(strF(2)) > 0, CInt(Val(strF(2))), 80)
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                    If strF(3).Contains("N") Then col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    mdgv.Columns.Add(col)
                Next
            End Set
        End Property

        ' 行数: 増やすと末尾に空行、減らすと末尾から削除 (残る行の値はそのまま)
        Public Property MaxMRows As Integer
            Get
                Return mdgv.Rows.Count
            End Get
            Set(value As Integer)
                Dim intN As Integer = mdgv.Rows.Count
                value = Math.Max(value, 0)
                If value > intN AndAlso mdgv.Columns.Count > 0 Then
                    mdgv.Rows.Add(value - intN)
                    For r As Integer = intN To value - 1
                        For c As Integer = 0 To mdgv.Columns.Count - 1
                            subSetValue(r, c, Nothing)
                        Next
                        subPaintRow(r)
                    Next
                ElseIf value < intN Then
                    If mintRow >= value Then
                        subEndEdit(False)
                        mintRow = value - 1
                        If mintRow < 0 Then mintCol = -1
                    End If
                    For r As Integer = intN - 1 To value Step -1
                        mdgv.Rows.RemoveAt(r)
                    Next
                End If
                subSyncCurrent()
            End Set
        End Property

        Public ReadOnly Property MRows(intMRow As Integer) As MRow
            Get
                Return New MRow(Me, mdgv.Rows(intMRow))
            End Get
        End Property

        Default Public ReadOnly Property Item(intMRow As Integer, strKey As String) As MCell
            Get
                Return New MCell(Me, intMRow, mdgv.Columns(strKey).Index)
            End Get
        End Property

        Public ReadOnly Property ActiveCell As MCell
            Get
                Return New MCell(Me, mintRow, mintCol)
            End Get
        End Property

        Public ReadOnly Property ActiveCellKey As String
            Get
                Return If(mintCol < 0, "", mdgv.Columns(mintCol).Name)
            End Get
        End Property

        Public ReadOnly Property ActiveMRowIndex As Integer
            Get
                Return mintRow
            End Get
        End Property

        ' 設定するとカーソル移動 (LeaveCell なし、編集は始めない)。幅 0 の列なら右の入力セルへ
        Public Property ActivePosition As MPosition
            Get
                Return New MPosition(mintRow, mintCol, 0)
            End Get
            Set(value As MPosition)
                Dim c As Integer = value.Column
                If value.MRow < 0 OrElse value.MRow >= MaxMRows OrElse c < 0 OrElse c >= mdgv.Columns.Count Then Exit Property
                If Not mdgv.Columns(c).Visible Then c = fncNextCol(c, 1)
                subGoto(value.MRow, c, False)
            End Set
        End Property

        ' ReadOnly: 入力・チェックの切替えをすべて受け付けない
        Public Property EditType As EditType
            Get
                Return menmEdit
            End Get
            Set(value As EditType)
                menmEdit = value
                If value = EditType.ReadOnly Then subEndEdit(False)
            End Set
        End Property

        Public Property AlternateMRowColor As Boolean
            Get
                Return mblnAlt
            End Get
            Set(value As Boolean)
                mblnAlt = value
                subPaintAll()
            End Set
        End Property

        Public Property MRowColorPattern As Color()
            Get
                Return mcolPattern
            End Get
            Set(value As Color())
                mcolPattern = If(value, New Color() {})
                subPaintAll()
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return mdgv.ScrollBars
            End Get
            Set(value As ScrollBars)
                mdgv.ScrollBars = value
            End Set
        End Property

        ' 全セルの値を空にする
        Public Sub Clear()
            For r As Integer = 0 To MaxMRows - 1
                For c As Integer = 0 To mdgv.Columns.Count - 1
                    subSetValue(r, c, Nothing)
                Next
            Next
        End Sub

        ' 列幅 (0 で非表示)
        Public Sub SetColumnWidth(intCol As Integer, intWidth As Integer)
            mdgv.Columns(intCol).Visible = intWidth > 0
            If intWidth > 0 Then mdgv.Columns(intCol).Width = intWidth
        End Sub

        Public Sub KeyAction(enmAction As MKeyAction)
            subAction(enmAction, MoveStatus.Programmatic)
        End Sub

        Friend Function fncGetValue(r As Integer, c As Integer) As Object
            If r < 0 OrElse c < 0 Then Return Nothing
            Return mdgv.Rows(r).Cells(c).Tag
        End Function

        Friend Sub subSetValue(r As Integer, c As Integer, value As Object)
            If r < 0 OrElse c < 0 Then Exit Sub
            Dim cell As DataGridViewCell = mdgv.Rows(r).Cells(c)
            cell.Tag = value
            If fncIs(c, "C") Then cell.Value = value IsNot Nothing AndAlso CBool(value) Else cell.Value = fncText(value, c)
            ' 編集中のセルへの書込みは編集文字列も置き換える (ハンドラーの書いた値が残る)
            If mblnText AndAlso r = mintRow AndAlso c = mintCol Then mtxtEdit.Text = fncText(value, c)
        End Sub

        Friend Function fncGetText(r As Integer, c As Integer) As String
            Dim strText As String = If(mblnText AndAlso r = mintRow AndAlso c = mintCol, mtxtEdit.Text, fncText(fncGetValue(r, c), c))
            Return If(strText = "" AndAlso fncIs(c, "Z"), "0", strText)
        End Function

        ' アクティブセルの編集文字列を置き換える (ReadOnly・入力不可セルでは何もしない)
        Friend Sub subSetText(r As Integer, c As Integer, value As String)
            If r < 0 OrElse r <> mintRow OrElse c <> mintCol OrElse menmEdit = EditType.ReadOnly Then Exit Sub
            subBeginEdit()
            If mblnText Then
                mtxtEdit.Text = value
                mtxtEdit.SelectionStart = mtxtEdit.TextLength
            End If
        End Sub

        ' 表示・編集の文字列。Z のセルは空と 0 が同じ (空白で表示し、Text は "0")
        Private Function fncText(value As Object, c As Integer) As String
            If fncIs(c, "Z") AndAlso (value Is Nothing OrElse (IsNumeric(value) AndAlso CDec(value) = 0)) Then Return ""
            Return If(value Is Nothing, "", CStr(value))
        End Function

        Private Function fncIs(c As Integer, strFlag As String) As Boolean
            Return c >= 0 AndAlso c < mtmpData.mlstCell.Count AndAlso mtmpData.mlstCell(c)(3).Contains(strFlag)
        End Function

        Private Function fncEditable(c As Integer) As Boolean
            Return fncIs(c, "E") AndAlso mdgv.Columns(c).Visible
        End Function

        ' 編集文字列をセルの値にする (値の文字列と同じなら何もしない)。数値セルは Decimal
        Private Sub subCommit()
            If Not mblnText Then Exit Sub
            Dim strText As String = mtxtEdit.Text
            Dim decValue As Decimal
            If strText = fncText(fncGetValue(mintRow, mintCol), mintCol) Then Exit Sub
            If strText = "" Then
                subSetValue(mintRow, mintCol, Nothing)
            ElseIf fncIs(mintCol, "N") AndAlso Decimal.TryParse(strText, decValue) Then
                subSetValue(mintRow, mintCol, decValue)
            Else
                subSetValue(mintRow, mintCol, strText)
            End If
        End Sub

        Friend Sub subPaintRow(r As Integer)
            Dim row As DataGridViewRow = mdgv.Rows(r)
            Dim colBack As Color = mdgv.DefaultCellStyle.BackColor
            If row.Tag IsNot Nothing Then
                colBack = CType(row.Tag, Color)
            ElseIf mblnAlt AndAlso mcolPattern.Length > 0 Then
                colBack = mcolPattern(r Mod mcolPattern.Length)
            End If
            row.DefaultCellStyle.BackColor = colBack
        End Sub

        Private Sub subPaintAll()
            For r As Integer = 0 To MaxMRows - 1
                subPaintRow(r)
            Next
        End Sub

        Private Sub subAction(enmAction As MKeyAction, enmStatus As MoveStatus)
            Select Case enmAction
                Case MKeyAction.EnterCell, MKeyAction.BeginInCol
                    ' アクティブ行 (無ければ 0 行目) の最初の入力セルで編集開始
                    If MaxMRows > 0 Then subGoto(Math.Max(mintRow, 0), fncNextCol(-1, 1), True)
                Case MKeyAction.Delete
                    If mblnText Then mtxtEdit.Text = ""
                Case MKeyAction.ExitEditEnterItem
                    subMoveItem(1, enmStatus)
            End Select
        End Sub

        ' LeaveCell を出す。取り消されなければ編集文字列を確定して True
        Private Function fncLeave(enmStatus As MoveStatus) As Boolean
            If mintRow < 0 Then Return True
            Dim e As New MLeaveCellEventArgs(enmStatus)
            RaiseEvent LeaveCell(Me, e)
            If e.Cancel Then
                If mblnText AndAlso (ContainsFocus OrElse ParentForm?.ActiveControl Is Me) Then mtxtEdit.Focus()
                Return False
            End If
            subCommit()
            Return True
        End Function

        ' 同じ行で列 c より右 (intDir = -1 なら左) の入力セルの列。無ければ -1
        Private Function fncNextCol(c As Integer, intDir As Integer) As Integer
            c += intDir
            Do While c >= 0 AndAlso c < mdgv.Columns.Count
                If fncEditable(c) Then Return c
                c += intDir
            Loop
            Return -1
        End Function

        ' 次 (前) の入力セルへ。行の端なら次 (前) の行へ。最後のセルでは留まる
        Private Sub subMoveItem(intDir As Integer, enmStatus As MoveStatus)
            If mintRow < 0 OrElse Not fncLeave(enmStatus) Then Exit Sub
            Dim r As Integer = mintRow
            Dim c As Integer = fncNextCol(mintCol, intDir)
            If c < 0 AndAlso r + intDir >= 0 AndAlso r + intDir < MaxMRows Then
                r += intDir
                c = fncNextCol(If(intDir > 0, -1, mdgv.Columns.Count), intDir)
            End If
            If c >= 0 Then subGoto(r, c, True)
        End Sub

        Private Sub subMoveRow(intDir As Integer, enmStatus As MoveStatus)
            If mintRow < 0 OrElse mintRow + intDir < 0 OrElse mintRow + intDir >= MaxMRows Then Exit Sub
            If fncLeave(enmStatus) Then subGoto(mintRow + intDir, mintCol, True)
        End Sub

        ' カーソルを (r, c) へ。前のセルの編集は確定して終える
        Private Sub subGoto(r As Integer, c As Integer, blnEdit As Boolean)
            If r < 0 OrElse r >= MaxMRows OrElse c < 0 Then Exit Sub
            If r <> mintRow OrElse c <> mintCol Then
                subEndEdit(True)
                mintRow = r
                mintCol = c
                subSyncCurrent()
            End If
            If blnEdit Then subBeginEdit()
        End Sub

        Private Sub subSyncCurrent()
            If mintRow >= 0 AndAlso mdgv.Columns(mintCol).Visible Then
                mdgv.CurrentCell = mdgv(mintCol, mintRow)
            Else
                mdgv.CurrentCell = Nothing
            End If
        End Sub

        Private Sub subBeginEdit()
            If mblnEdit OrElse mintRow < 0 OrElse menmEdit = EditType.ReadOnly OrElse Not fncEditable(mintCol) Then Exit Sub
            mblnEdit = True
            If Not fncIs(mintCol, "C") Then
                mblnText = True
                mtxtEdit.Text = fncText(fncGetValue(mintRow, mintCol), mintCol)
                mtxtEdit.TextAlign = If(fncIs(mintCol, "N"), HorizontalAlignment.Right, HorizontalAlignment.Left)
                subPlaceEdit()
                mtxtEdit.Visible = True
                If ContainsFocus Then mtxtEdit.Focus()
                If HighlightEditText Then mtxtEdit.SelectAll() Else mtxtEdit.SelectionStart = mtxtEdit.TextLength
            End If
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
        End Sub

        Private Sub subEndEdit(blnCommit As Boolean)
            If blnCommit Then subCommit()
            If mtxtEdit.Focused Then mdgv.Focus()
            mtxtEdit.Visible = False
            mblnEdit = False
            mblnText = False
        End Sub

        Private Sub subPlaceEdit()
            Dim rct As Rectangle = mdgv.GetCellDisplayRectangle(mintCol, mintRow, False)
            If rct.Width = 0 Then rct = New Rectangle(-1000, 0, 50, 20)
            rct.Inflate(-2, -2)
            mtxtEdit.Bounds = rct
        End Sub

        Private Sub subNotifyCheck()
            If fncIs(mintCol, "C") AndAlso fncEditable(mintCol) AndAlso menmEdit = EditType.ReadWrite Then
                RaiseEvent CellNotify(Me, New MCellNotifyEventArgs(CellNotifyEvents.CheckChanged))
            End If
        End Sub

        ' グリッド内のキー: KeyDown を出し、Handled でなければ割当て・移動。True で処理済み
        Private Function fncKey(enmKey As Keys) As Boolean
            Dim e As New KeyEventArgs(enmKey)
            OnKeyDown(e)
            If e.Handled Then Return True
            Dim intActions() As Integer = Nothing
            If Shortcuts.mdicKey.TryGetValue(enmKey, intActions) Then
                For Each i As Integer In intActions
                    If i >= 0 Then subAction(CType(i, MKeyAction), If(enmKey = Keys.Enter, MoveStatus.EnterKeyIsPressed, MoveStatus.Programmatic))
                Next
                Return Array.Exists(intActions, Function(i) i >= 0)
            End If
            Select Case enmKey
                Case Keys.Enter
                    subMoveItem(1, MoveStatus.EnterKeyIsPressed)
                Case Keys.Tab, Keys.Tab Or Keys.Shift
                    subMoveItem(If(enmKey = Keys.Tab, 1, -1), MoveStatus.TabKeyIsPressed)
                Case Keys.Up
                    subMoveRow(-1, MoveStatus.ArrowKeyUpIsPressed)
                Case Keys.Down
                    subMoveRow(1, MoveStatus.ArrowKeyDownIsPressed)
                Case Keys.Space
                    If Not fncIs(mintCol, "C") Then Return False
                    subNotifyCheck()
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ' セルのクリック: 別のセルなら LeaveCell の後で移動・編集開始。チェックボックスなら CheckChanged
        Private Sub subClick(r As Integer, c As Integer)
            If r <> mintRow OrElse c <> mintCol Then
                If Not fncLeave(MoveStatus.MouseClick) Then Exit Sub
                subGoto(r, c, True)
                If r <> mintRow OrElse c <> mintCol Then Exit Sub
            Else
                subBeginEdit()
            End If
            subNotifyCheck()
        End Sub

        ' 編集していないセルで文字を打つと、その文字から編集を始める
        Private Sub subTyped(e As KeyPressEventArgs)
            If mblnEdit OrElse Char.IsControl(e.KeyChar) OrElse Not fncKeyOK(e.KeyChar) Then Exit Sub
            subBeginEdit()
            If mblnText Then
                mtxtEdit.Text = e.KeyChar
                mtxtEdit.SelectionStart = 1
            End If
        End Sub

        ' 数値セルは数字・符号・小数点・桁区切りのみ
        Private Function fncKeyOK(chr As Char) As Boolean
            Return Char.IsControl(chr) OrElse Not fncIs(mintCol, "N") OrElse Char.IsDigit(chr) OrElse "-.,".Contains(chr)
        End Function

        Private Sub mtxtEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles mtxtEdit.KeyPress
            e.Handled = Not fncKeyOK(e.KeyChar)
        End Sub

        Private Sub mtxtEdit_DoubleClick(sender As Object, e As EventArgs) Handles mtxtEdit.DoubleClick
            OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If mblnText Then mtxtEdit.Focus() Else mdgv.Focus()
        End Sub

        ' フォーカスがグリッドから出るとき編集文字列を値にする (編集状態は残す)
        Protected Overrides Sub OnLeave(e As EventArgs)
            subCommit()
            MyBase.OnLeave(e)
        End Sub

        ' 表示用 DataGridView: 標準のキー・マウスによるセル移動は止め、親に任せる
        Private Class clsGrid
            Inherits DataGridView
            Private ReadOnly mrs As MultiRowSheet

            Public Sub New(objSheet As MultiRowSheet)
                mrs = objSheet
            End Sub

            Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
                Return mrs.fncKey(keyData) OrElse MyBase.ProcessCmdKey(msg, keyData)
            End Function

            Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            End Sub

            Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
                mrs.subTyped(e)
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                Dim hit As HitTestInfo = HitTest(e.X, e.Y)
                If hit.Type <> DataGridViewHitTestType.Cell OrElse e.Button <> MouseButtons.Left Then Exit Sub
                If Not ContainsFocus Then Focus()
                mrs.subClick(hit.RowIndex, hit.ColumnIndex)
            End Sub

            Protected Overrides Sub OnDoubleClick(e As EventArgs)
                If mrs.mintRow >= 0 Then mrs.OnDoubleClick(e)
            End Sub
        End Class

    End Class

End Namespace
