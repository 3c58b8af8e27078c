' 代替部品 (stand-in): 検索画面の共通部品 — replaces the maker's search dialogs, not the original code.
Imports Npgsql

' 一覧画面の部品: 上に条件と絞込み欄、中央に一覧、下に OK/キャンセル (Enter = OK, Esc = キャンセル)
Friend Class clsListPart
    Friend txt As New TextBox With {.Width = 200}
    Friend lbl As New Label With {.AutoSize = True, .Margin = New Padding(3, 6, 3, 0)}
    Friend lv As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .Dock = DockStyle.Fill}
    Friend lstChk As New List(Of Long)    ' チェックした順のコード (CheckBoxes 時)
    Private mdtb As DataTable
    Private mblnFill As Boolean

    Friend Sub New(frm As Form, strTitle As String, strCols As String, subChoose As Action)
        frm.Text = strTitle : frm.Size = New Size(620, 400)
        frm.StartPosition = FormStartPosition.CenterParent : frm.MinimizeBox = False : frm.ShowInTaskbar = False
        ' 列 "見出し:幅" (幅が負なら右寄せ)
        For Each s In strCols.Split(","c)
            Dim a = s.Split(":"c), w = CInt(a(1))
            lv.Columns.Add(a(0), Math.Abs(w), If(w < 0, HorizontalAlignment.Right, HorizontalAlignment.Left))
        Next
        frm.Controls.Add(lv)
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
        pnl.Controls.AddRange({lbl, txt})
        frm.Controls.Add(pnl)
        AddHandler fncButtons(frm, DialogResult.Cancel).Click, Sub() subChoose()
        AddHandler lv.DoubleClick, Sub() subChoose()
        AddHandler txt.TextChanged, Sub() subFill()
        AddHandler txt.KeyDown, Sub(o, e) If e.KeyCode = Keys.Down Then lv.Focus()
        AddHandler lv.ItemChecked, AddressOf lv_ItemChecked
    End Sub

    ' 一覧を読み直す (prm = 名前, 値, 名前, 値 ...)
    Friend Sub subLoad(cnn As NpgsqlConnection, strSQL As String, ParamArray prm() As Object)
        Using cmd As New NpgsqlCommand(strSQL, cnn)
            For i = 0 To prm.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(prm(i)), prm(i + 1))
            Next
            mdtb = New DataTable
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(mdtb)
            End Using
        End Using
        lstChk.Clear()
        txt.Text = ""
        subFill()
        txt.FindForm().ActiveControl = txt
    End Sub

    ' 絞込み: 表示列のどれかに入力文字を含む行
    Private Sub subFill()
        If mdtb Is Nothing Then Return
        Dim strF = txt.Text.Trim.ToUpper
        mblnFill = True
        lv.BeginUpdate()
        lv.Items.Clear()
        For Each row As DataRow In mdtb.Rows
            Dim strItem(lv.Columns.Count - 1) As String
            For i = 0 To strItem.Length - 1
                strItem(i) = row(i).ToString
            Next
            If strF = "" OrElse strItem.Any(Function(s) s.ToUpper.Contains(strF)) Then
                Dim itm = lv.Items.Add(New ListViewItem(strItem) With {.Tag = row})
                If lv.CheckBoxes Then itm.Checked = lstChk.Contains(CLng(row(0)))
            End If
        Next
        If lv.Items.Count > 0 Then lv.Items(0).Selected = True : lv.Items(0).Focused = True
        lv.EndUpdate()
        mblnFill = False
    End Sub

    Private Sub lv_ItemChecked(sender As Object, e As ItemCheckedEventArgs)
        If mblnFill Then Return
        Dim lngCD = CLng(CType(e.Item.Tag, DataRow)(0))
        lstChk.Remove(lngCD)
        If e.Item.Checked Then lstChk.Add(lngCD)
    End Sub

    ' 選択行 (無ければ Nothing)
    Friend ReadOnly Property Row As DataRow
        Get
            Return If(lv.SelectedItems.Count = 0, Nothing, CType(lv.SelectedItems(0).Tag, DataRow))
        End Get
    End Property
End Class

Friend Module modDialogs
    ' 下部の OK/キャンセル ボタン。OK の処理は呼出し側が Click に付ける
    Friend Function fncButtons(frm As Form, enmCancel As DialogResult) As Button
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        Dim btnC As New Button With {.Text = "キャンセル", .DialogResult = enmCancel}
        Dim btnO As New Button With {.Text = "OK"}
        pnl.Controls.AddRange({btnC, btnO})
        frm.Controls.Add(pnl)
        frm.AcceptButton = btnO : frm.CancelButton = btnC
        Return btnO
    End Function
End Module
