' テスト用の補助: 画面の起動と終了、キー入力、メッセージボックスとダイアログへの応答、DB の準備。
Imports System.Reflection

Module modTest
    Public gfrm As frmYA0703
    Public glstMsg As New List(Of String)                              ' 表示されたメッセージ
    Public gstrMsgButton As String = ""                                ' 押すボタン ("" なら最初のボタン)
    Public gdicAnswer As New Dictionary(Of Type, Action(Of Form))      ' ダイアログ型ごとの応答
    Private mtmr As Timer
    Private mstrCommonXml As String
    Private ReadOnly mflg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' DB の伝票と採番を空にし、共通設定を元に戻して単独起動する
    Public Function fncStart() As frmYA0703
        Dim strXml As String = IO.Path.Combine(gstrAPL_PATH, "INI", "共通設定.xml")
        If mstrCommonXml Is Nothing Then mstrCommonXml = IO.File.ReadAllText(strXml)
        IO.File.WriteAllText(strXml, mstrCommonXml)
        subSQL("DELETE FROM tnatz; UPDATE saiban SET no = 0; DELETE FROM setmf WHERE cd >= 7700 AND cd < 7800;" & _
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
        subPump()
        Return gfrm
    End Function

    Public Sub subClose()
        If gfrm IsNot Nothing AndAlso Not gfrm.IsDisposed Then gfrm.Close() : gfrm.Dispose()
        subPump()
    End Sub

    Public Sub subPump(Optional ByVal intMs As Integer = 150)
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do While sw.ElapsedMilliseconds < intMs
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ' モーダル画面への応答 (メッセージボックスはボタンを押し、文言を glstMsg に残す)
    Private Sub subAnswer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                glstMsg.Add(CStr(f.GetType().GetField("msgbox_text", mflg).GetValue(f)))
                Dim btn As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) gstrMsgButton = "" OrElse b.Text = gstrMsgButton)
                btn.PerformClick()
            ElseIf gdicAnswer.ContainsKey(f.GetType()) Then
                Dim act As Action(Of Form) = gdicAnswer(f.GetType())
                act(f)
            End If
        Next
    End Sub

    ' 画面・部品の非公開メソッドの呼び出し (自前のハンドラーやキー入力)
    Public Function fncInvoke(ByVal obj As Object, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = obj.GetType()
        Do While t.GetMethod(strName, mflg) Is Nothing
            t = t.BaseType
        Loop
        Dim r As Object = t.GetMethod(strName, mflg).Invoke(obj, args)
        subPump(50)
        Return r
    End Function

    ' キー入力 (コントロールの KeyDown; F キー・矢印・Shift は画面へ)
    Public Sub subKey(ByVal ctrl As Control, ByVal k As Keys)
        fncInvoke(ctrl, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    ' SQL の実行 (テストデータの準備)。結果の最初の値を返す
    Public Function subSQL(ByVal strSQL As String) As Object
        Using cnn As New Npgsql.NpgsqlConnection("Host=localhost;Database=ya0703;Username=ya0703;Password=ya0703")
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
