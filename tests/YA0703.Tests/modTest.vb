' テスト用の補助: 画面の起動と終了、キー入力、メッセージボックスとダイアログへの応答、DB の準備。
Imports System.Reflection

Module modTest
    Public gfrm As frmYA0703
    ''' <summary>
    ''' Filled by subAnswer from the timer; tests check the newest entry.
    ''' </summary>
    Public glstMsg As New List(Of String)                              ' 表示されたメッセージ
    ''' <summary>
    ''' Matched against button text. When no button matches, subAnswer clicks the first one.
    ''' </summary>
    Public gstrMsgButton As String = ""                                ' 押すボタン (無ければ最初のボタン)
    ''' <summary>
    ''' Looked up by exact form type for each visible open form; fncStart clears it.
    ''' </summary>
    Public gdicAnswer As New Dictionary(Of Type, Action(Of Form))      ' ダイアログ型ごとの応答
    ''' <summary>
    ''' Created on the first fncStart and never stopped, so one timer serves every later test.
    ''' </summary>
    Private mtmr As Timer
    ''' <summary>
    ''' Keyed by file path. The first content read for a path stays the baseline for the whole run.
    ''' </summary>
    Private mdicXml As New Dictionary(Of String, String)               ' 設定ファイルの元の内容
    ''' <summary>
    ''' Includes non-public members, which are needed for the message box text field and the
    ''' protected On methods.
    ''' </summary>
    Private ReadOnly mflg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' DB の伝票と採番を空にし、共通設定を元に戻して単独起動する
    Public Function fncStart() As frmYA0703
        subRestoreIni()
        ' Resetting saiban restarts slip numbering. The 7700–7799 product and set rows are the
        ' ones tests insert.
        fncSQL("DELETE FROM tnatz; UPDATE saiban SET no = 0; DELETE FROM setmf WHERE cd >= 7700 AND cd < 7800;" & _
               " DELETE FROM syohn WHERE cd >= 7700 AND cd < 7800")
        glstMsg.Clear()
        gstrMsgButton = ""
        gdicAnswer.Clear()
        If mtmr Is Nothing Then
            mtmr = New Timer With {.Interval = 50}
            AddHandler mtmr.Tick, AddressOf subAnswer
            mtmr.Start()
        End If
        gobjCommDB = Nothing
        gfrm = New frmYA0703()
        gfrm.Show()
        ' Pumping lets the form finish showing and lets the timer answer any startup dialogs
        ' before the test acts.
        subPump()
        Return gfrm
    End Function

    Public Sub subClose()
        ' Skips a form the test has already closed and disposed.
        If gfrm IsNot Nothing AndAlso Not gfrm.IsDisposed Then gfrm.Close() : gfrm.Dispose()
        subPump()
        subRestoreIni()
    End Sub

    ' 設定ファイル (INI) をテスト開始時の内容に戻す
    Private Sub subRestoreIni()
        For Each strXml As String In IO.Directory.GetFiles(IO.Path.Combine(gstrAPL_PATH, "INI"))
            ' Only a path's first sighting is recorded, so later test writes never become the
            ' baseline.
            If Not mdicXml.ContainsKey(strXml) Then mdicXml(strXml) = IO.File.ReadAllText(strXml)
            IO.File.WriteAllText(strXml, mdicXml(strXml))
        Next
    End Sub

    Public Sub subPump(Optional ByVal intMs As Integer = 150)
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        ' DoEvents is called in a loop rather than one sleep, so the timer's Tick and modal
        ' dialogs keep running while the test waits.
        Do While sw.ElapsedMilliseconds < intMs
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ' モーダル画面への応答 (メッセージボックスはボタンを押し、文言を glstMsg に残す)
    Private Sub subAnswer(ByVal sender As Object, ByVal e As EventArgs)
        ' The open forms are copied to a list first because answering closes forms, which changes
        ' Application.OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            ' Message boxes are recognised by the type name, and their text is read from the field
            ' msgbox_text.
            If f.GetType().Name = "MessageBoxForm" Then
                glstMsg.Add(CStr(f.GetType().GetField("msgbox_text", mflg).GetValue(f)))
                Dim btns As List(Of Button) = f.Controls.OfType(Of Button).ToList()
                Dim btn As Button = If(btns.FirstOrDefault(Function(b) b.Text = gstrMsgButton), btns.First())
                btn.PerformClick()
            ElseIf gdicAnswer.ContainsKey(f.GetType()) Then
                Try
                    gdicAnswer(f.GetType())(f)
                Catch ex As Exception
                    ' On failure the exception text goes into glstMsg and the dialog is closed, so
                    ' a modal loop does not hang the test.
                    glstMsg.Add(ex.ToString)        ' 応答の失敗で止まらないよう閉じる
                    f.Close()
                End Try
            End If
        Next
    End Sub

    ' 画面・部品の非公開メソッドの呼び出し (自前のハンドラーやキー入力)
    Public Function fncInvoke(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = obj.GetType()
        ' Walks up the base types, because the On methods are declared on framework base classes.
        Do While t.GetMethod(strName, mflg) Is Nothing
            t = t.BaseType
        Loop
        Dim r As Object = t.GetMethod(strName, mflg).Invoke(obj, args)
        subPump(50)
        Return r
    End Function

    ' キー入力 (コントロールの KeyDown; F キー・矢印・Shift は画面へ)
    Public Sub subKey(ByVal ctrl As Control, ByVal k As Keys)
        ' Calls OnKeyDown directly, so the control handles the key without needing focus.
        fncInvoke(ctrl, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    ' 新規で伝票ヘッダーを入れ、伝票番号で Enter (空なら採番)
    Public Sub subHeader(Optional ByVal strDenp As String = "", Optional ByVal strTenpo As String = "1")
        ' F6 is sent before the fields are filled. The shelf number 10 and the time 13:45 are
        ' fixed for every header.
        subKey(gfrm, Keys.F6)
        gfrm.txtTenpo.Text = strTenpo
        gfrm.txtTana.Text = "10"
        gfrm.txtSTime.Text = "13:45"
        gfrm.txtDenp.Text = strDenp
        subKey(gfrm.txtDenp, Keys.Enter)
    End Sub

    ' 明細 intRow のセル strKey に入力して Enter
    Public Sub subCell(ByVal intRow As Integer, ByVal strKey As String, ByVal strText As String)
        Dim mrs As GrapeCity.Win.ElTabelle.MultiRowSheet = gfrm.mrsMEISAI
        ' The column comes from gstrCols, whose order must match the sheet's columns. A key that
        ' is not in the list gives index -1.
        mrs.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(intRow, Array.IndexOf(gstrCols, strKey), 0)
        mrs.ActiveCell.Text = strText
        ' Leaving edit this way commits the cell the way Enter does, so the cell's checks run.
        mrs.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.ExitEditEnterItem)
        subPump(50)
    End Sub
    Public ReadOnly gstrCols() As String = {"JAN", "HINBAN", "JAN_NM", "COLOR", "SIZE_A", "ITEM", "DKIN", "UKIN", "ZAIKO", "KOSU", "chkDelete"}

    ' 商品コードと数量の明細を入力
    Public Sub subLine(ByVal intRow As Integer, ByVal strJan As String, ByVal strKosu As String)
        subCell(intRow, "JAN", strJan)
        subCell(intRow, "KOSU", strKosu)
    End Sub

    ' 取消チェックのクリック (利用者と同じ経路)
    Public Sub subClickCheck(ByVal intRow As Integer)
        Dim dgv As DataGridView = CType(gfrm.mrsMEISAI.Controls(0), DataGridView)
        ' Column 10 is chkDelete's position in gstrCols, inside the grid assumed to be the sheet's
        ' first child control.
        Dim rc As Rectangle = dgv.GetCellDisplayRectangle(10, intRow, False)
        ' Pressing at the cell centre makes the grid's hit test land on that cell.
        fncInvoke(dgv, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, rc.X + rc.Width \ 2, rc.Y + rc.Height \ 2, 0))
    End Sub

    ' 新規伝票を1枚登録 (明細は 商品コード, 数量 の組)
    Public Sub subNewSlip(ByVal strDenp As String, ByVal ParamArray strLines() As String)
        subHeader(strDenp)
        ' strLines must come in pairs of code and quantity; pair i is entered on sheet row i \ 2.
        For i As Integer = 0 To strLines.Length - 1 Step 2
            subLine(i \ 2, strLines(i), strLines(i + 1))
        Next
        subKey(gfrm, Keys.F12)
    End Sub

    ' 画面内の最初の指定型コントロール
    Public Function fncFind(Of T As Control)(ByVal ctrl As Control) As T
        ' Searches depth first and returns the first match in control order, or Nothing.
        For Each c As Control In ctrl.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim r As T = fncFind(Of T)(c)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ' 一覧ダイアログで列 intCol が strText の行を選び OK
    Public Sub subChoose(ByVal f As Form, ByVal intCol As Integer, ByVal ParamArray strText() As String)
        Dim lv As ListView = fncFind(Of ListView)(f)
        For Each itm As ListViewItem In lv.Items
            itm.Selected = False
            ' Texts are trimmed before comparing. Checked is set only when the list shows
            ' checkboxes.
            If strText.Contains(itm.SubItems(intCol).Text.Trim) Then itm.Selected = True : itm.Checked = lv.CheckBoxes
        Next
        CType(f.AcceptButton, Button).PerformClick()
    End Sub

    ' パスワード画面に番号を入れて OK
    Public Sub subPass(ByVal f As Form, ByVal strPass As String)
        fncFind(Of TextBox)(f).Text = strPass
        CType(f.AcceptButton, Button).PerformClick()
    End Sub

    ' SQL の実行 (テストデータの準備)。結果の最初の値を返す
    Public Function fncSQL(ByVal strSQL As String) As Object
        ' Opens a new connection on every call. ExecuteScalar returns the first column of the
        ' first row, so several statements can share one string.
        Using cnn As New Npgsql.NpgsqlConnection("Host=localhost;Database=ya0703;Username=ya0703;Password=ya0703")
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
