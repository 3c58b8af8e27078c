' 仕事ごとのテスト: 起動と同じく画面を作り、テスト用DBに対して画面の操作・ハンドラーで動かす。
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new JobTests for each Fact and calls Dispose after it, so subClose runs
    ''' after every test, including tests whose asserts fail.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        subClose()
    End Sub

    ''' <summary>
    ''' Right after start the form is in new-entry mode with today's date, two store and two staff
    ''' entries, and three department rows loaded.
    ''' </summary>
    <Fact> Public Sub 起動で設定とマスターを読み新規モードになる()
        Dim frm As frmYA0703 = fncStart()
        Assert.Equal("棚卸 入力", frm.CntHP.mcntHP_NAME(0))
        Assert.Equal("棚卸入力", frm.CntHP.mcntHP_NAME(1))
        Assert.Equal("山田 太郎", frm.CntHP.mcntHP_NAME(9))
        Assert.Equal("YA0703棚卸入力", frm.Text)
        Assert.Equal(2, frm.cboTenpo.Items.Count)
        Assert.Equal(2, frm.cboTanto.Items.Count)
        Assert.Equal(3, gdtbBUMON.Rows.Count)
        Assert.Equal("レッド", fncGetNM_MyTable(gdtbCOLOR, 1))
        Assert.True(frm.pnlKey.Enabled)
        Assert.Equal(gstr新規処理, frm.lbl処理区分.Text)
        Assert.Equal("1", frm.txtTanto.Text)
        Assert.Equal("1", frm.txtTanmatu.Text)
        Assert.Equal(Format(Today, "yyyy/MM/dd"), frm.txtSDate.Text)
        ' F6 is offered before a slip header exists, but F12 (execute) is not.
        Assert.True(frm.CntFP.mcntFPintF_FUNC(6))
        Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
    End Sub

    ''' <summary>
    ''' Enter on the header takes the first slip number, 1, locks the key fields and leaves one grid
    ''' row marked "*" as the input row.
    ''' </summary>
    <Fact> Public Sub 伝票ヘッダーのEnterで採番し明細入力へ()
        Dim frm As frmYA0703 = fncStart()
        subHeader()
        Assert.Equal("1", frm.txtDenp.Text)
        Assert.False(frm.txtTenpo.Enabled)
        Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
        Assert.Equal("*", frm.mrsMEISAI.RowHeaders(0, 0, 0).Caption)
        ' Of the 24 function keys, only 3 (cancel, see the F3 test) and 12 (execute) are on while
        ' lines are entered; the loop checks every key against that rule.
        For i As Integer = 1 To 24
            Assert.Equal(i = 3 OrElse i = 12, frm.CntFP.mcntFPintF_FUNC(i))
        Next
        ' An empty glstMsg means no message box was raised during the header step.
        Assert.Empty(glstMsg)
    End Sub

    <Fact> Public Sub 明細入力で商品を引き新しい入力行と数量計()
        Dim frm As frmYA0703 = fncStart()
        subHeader()
        ' A code with quantity 3 in row 0 fills name, part number, department, colour, size and
        ' stock 12 from the masters, appends a new "*" row and numbers row 0 as 1.
        subLine(0, "4901234567894", "3")
        Dim mrs As GrapeCity.Win.ElTabelle.MultiRowSheet = frm.mrsMEISAI
        Assert.Equal("Tシャツ", mrs(0, "JAN_NM").Value)
        Assert.Equal("TS-001", mrs(0, "HINBAN").Value)
        Assert.Equal("衣料", mrs(0, "ITEM").Value)
        Assert.Equal("レッド", mrs(0, "COLOR").Value)
        Assert.Equal("M", mrs(0, "SIZE_A").Value)
        Assert.Equal(12D, CDec(mrs(0, "ZAIKO").Value))
        Assert.Equal(2, mrs.MaxMRows)
        Assert.Equal("1", mrs.RowHeaders(0, 0, 0).Caption)
        Assert.Equal("*", mrs.RowHeaders(1, 0, 0).Caption)
        Assert.Equal("3", frm.lblTkosu.Text)
        subCell(0, "UKIN", "2000")
        ' The retail price 2000 becomes 2200 with tax, ten percent more, and the line total 6600
        ' is 2200 times the quantity 3; gudtMeisai is 1-based, so index 1 is grid row 0.
        Assert.Equal(2200D, gudtMeisai(1).decUKINS)          ' 税区分 9 → 部門の 1: 税込計算
        Assert.Equal(6600D, gudtMeisai(1).decUKEIS)
        mrs.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(0, 0, 0)
        ' fncKey is called by reflection with Down while row 0's code cell is active; leaving an
        ' unchanged code this way must not reset the typed price.
        fncInvoke(mrs, "fncKey", Keys.Down)                   ' 変えていない商品コードを矢印で離れても
        Assert.Equal(2000D, CDec(mrs(0, "UKIN").Value))       ' 入力した上代は残る
        ' A code whose department is not in the master is refused: the message is shown, focus
        ' stays on row 1's code cell and no row is appended, so MaxMRows stays 2.
        subCell(1, "JAN", "5555")                             ' 部門が未登録の商品
        Assert.Equal(gstrMsg部門未登録, glstMsg.Last)
        Assert.Equal(1, mrs.ActiveMRowIndex)
        Assert.Equal("JAN", mrs.ActiveCellKey)
        Assert.Equal(2, mrs.MaxMRows)
    End Sub

    <Fact> Public Sub 取消チェックの行は数量計と登録から外れる()
        Dim frm As frmYA0703 = fncStart()
        subHeader()
        subLine(0, "4901234567894", "3")
        subLine(1, "1001", "2")
        Assert.Equal("5", frm.lblTkosu.Text)
        ' Checking row 1 cancels that line: the total drops from 5 (3 + 2) to 3, and
        ' gudtMeisai(2), which is grid row 1, gets intchkDelete 1.
        subClickCheck(1)
        Assert.Equal("3", frm.lblTkosu.Text)
        Assert.Equal(1, gudtMeisai(2).intchkDelete)
        subKey(frm, Keys.F12)
        ' Had the cancelled set 1001 been kept, the count would be 4: the first line, the set row
        ' and its two component rows, as the next test shows.
        Assert.Equal(1L, CLng(fncSQL("SELECT count(*) FROM tnatz")))      ' セットも展開されない
    End Sub

    <Fact> Public Sub 実行でセットを展開して新規登録し画面を戻す()
        Dim frm As frmYA0703 = fncStart()
        ' With the confirm flag on and the answer Yes, exactly one message appears, the
        ' new-registration prompt, and it is accepted.
        gblnIni実行chk = True
        gstrMsgButton = "Yes"
        subNewSlip("", "1001", "3")
        Assert.Contains("新規登録処理", glstMsg.Single())
        Assert.Equal("伝票番号 :   1 を新規登録しました。", frm.CntFP.mcntFPstrMsg)
        ' The component row with bgyo 1 stores today's date as yyyyMMdd, so components take the
        ' slip's date.
        Assert.Equal(CLng(Format(Today, "yyyyMMdd")), CLng(fncSQL("SELECT sdate FROM tnatz WHERE bgyo = 1")))
        ' Sorted by code, the rows are the set 1001 itself with quantity 3 and bgyo 0, then its
        ' two components with bgyo 2 and 1 and quantities 3 and 6, all at the slip time 134500.
        Assert.Equal("1001:3:0 4901234567801:3:2 4901234567894:6:1", fncSQL("SELECT string_agg(jan || ':' || kosu::int || ':' || bgyo, ' ' ORDER BY jan) FROM tnatz WHERE denp = 1 AND stime = 134500"))
        Assert.Equal("1", fncSQL("SELECT string_agg(DISTINCT tanto::text, ' ') FROM tnatz WHERE denp = 1"))   ' 構成商品の行も伝票の担当者
        ' After saving, the form returns to an empty header ready for the next slip.
        Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
        Assert.Equal("", frm.txtDenp.Text)
        Assert.True(frm.txtTenpo.Enabled)
    End Sub

    <Fact> Public Sub 変更で伝票を読み明細を更新する()
        Dim frm As frmYA0703 = fncStart()
        subNewSlip("5", "4901234567894", "3", "4901234567801", "1")
        subKey(frm, Keys.F7)
        Assert.Equal(gstr変更処理, frm.lbl処理区分.Text)
        frm.txtTenpo.Text = "1" : frm.txtDenp.Text = "5"
        subKey(frm.txtDenp, Keys.Enter)
        ' Two saved lines plus the input row make 3 rows, and the stored time 134500 shows as
        ' 13:45.
        Assert.Equal(3, frm.mrsMEISAI.MaxMRows)
        Assert.Equal("マグカップ", frm.mrsMEISAI(1, "JAN_NM").Value)
        Assert.Equal("13:45", frm.txtSTime.Text)
        ' After the quantity change and a third code, F12 rewrites the slip under the same seq 1
        ' with all three lines.
        subCell(1, "KOSU", "4")
        subLine(2, "4901234567818", "2")
        subKey(frm, Keys.F12)
        Assert.Equal("伝票番号 :   5 を変更登録しました。", frm.CntFP.mcntFPstrMsg)
        Assert.Equal("4901234567801:4 4901234567818:2 4901234567894:3", fncSQL("SELECT string_agg(jan || ':' || kosu::int, ' ' ORDER BY jan) FROM tnatz WHERE denp = 5 AND seq = 1"))
    End Sub

    <Fact> Public Sub 削除で伝票を読み実行で消す()
        Dim frm As frmYA0703 = fncStart()
        subNewSlip("7", "4901234567894", "3")
        subKey(frm, Keys.F8)
        frm.txtTenpo.Text = "1" : frm.txtDenp.Text = "7"
        subKey(frm.txtDenp, Keys.Enter)
        ' In delete mode the slip is shown read-only with the key panel locked, and the guide says
        ' F12 deletes it.
        Assert.Equal(GrapeCity.Win.ElTabelle.EditType.ReadOnly, frm.mrsMEISAI.EditType)
        Assert.False(frm.pnlKey.Enabled)
        Assert.Equal(" F12実行で、この伝票を削除します。", frm.CntFP.mcntFPstrMsg)
        subKey(frm, Keys.F12)
        Assert.Equal("伝票番号 :   7 を削除しました。", frm.CntFP.mcntFPstrMsg)
        ' F12 removes every tnatz row of slip 7, leaving the table empty.
        Assert.Equal(0L, CLng(fncSQL("SELECT count(*) FROM tnatz")))
    End Sub

    <Fact> Public Sub 伝票検索で選んだ伝票をそのSEQで読む()
        Dim frm As frmYA0703 = fncStart()
        subNewSlip("8", "4901234567894", "3")
        ' This adds a second slip 8 row under seq 2 with another code, staff 2 and its own date,
        ' so slip 8 now has seq 1 and seq 2.
        fncSQL("INSERT INTO tnatz (kaisya, tenpo, kubn, htno, denp, seq, line, jan, kosu, tanto, sdate) VALUES (1, 1, 1, 1, 8, 2, 1, 4901234567801, 9, 2, 20261201)")
        ' The slip search dialog is answered by picking the row whose column 3 holds 2; F11 in
        ' change mode opens it once the store is filled.
        gdicAnswer(GetType(FrmDENP_Get.frmDENP_Get)) = Sub(f) subChoose(f, 3, "2")
        subKey(frm, Keys.F7)
        frm.txtTenpo.Text = "1"
        subKey(frm, Keys.F11)
        ' The form loads seq 2, not the lower seq 1: one line plus the input row, with that slip's
        ' own date.
        Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
        Assert.Equal("マグカップ", frm.mrsMEISAI(0, "JAN_NM").Value)
        Assert.Equal("2026/12/01", frm.txtSDate.Text)
        Assert.Equal("8", frm.txtDenp.Text)
        Assert.Equal(2, gobjTNATZ.mudtKey.intSEQ)
    End Sub

    <Fact> Public Sub 中止で入力中の伝票を捨てる()
        Dim frm As frmYA0703 = fncStart()
        subHeader()
        subLine(0, "4901234567894", "3")
        ' F3 discards the slip being entered: the grid empties, the key fields and F6 come back,
        ' the total resets to 0 and nothing reaches tnatz.
        subKey(frm, Keys.F3)
        Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
        Assert.True(frm.txtTenpo.Enabled)
        Assert.True(frm.CntFP.mcntFPintF_FUNC(6))
        Assert.Equal("0", frm.lblTkosu.Text)
        Assert.Equal(0L, CLng(fncSQL("SELECT count(*) FROM tnatz")))
    End Sub

    <Fact> Public Sub 終了で担当者を共通設定に書き戻し接続を閉じる()
        Dim frm As frmYA0703 = fncStart()
        Dim cnn As Npgsql.NpgsqlConnection = gobjCommDB.mcnnMate
        glngIni担当者 = 2
        ' F1 on the first page ends the program: the form closes or hides, the connection captured
        ' above is closed, and the staff code 2 is written back to the common settings file.
        subKey(frm, Keys.F1)
        Assert.True(frm.IsDisposed OrElse Not frm.Visible)
        Assert.Equal(ConnectionState.Closed, cnn.State)
        Assert.Contains("<Xml担当者>2</Xml担当者>", IO.File.ReadAllText(IO.Path.Combine(gstrAPL_PATH, "INI", "共通設定.xml")))
    End Sub

    <Fact> Public Sub 担当者変更はパスワードが合うまで検索し直す()
        Dim frm As frmYA0703 = fncStart()
        Dim intCount As Integer = 0
        ' This answer picks 2 the first time and 1 afterwards, so intCount shows how often the
        ' search was opened.
        gdicAnswer(GetType(FrmMs_Get.frmMs_Get)) = Sub(f)
                                                         intCount += 1
                                                         subChoose(f, 0, If(intCount = 1, "2", "1"))
                                                     End Sub
        gdicAnswer(GetType(FrmPassWard.frmPassW)) = Sub(f) subPass(f, "1111")
        ' Shift switches to the second key page, where F1 changes the staff member through the
        ' search and then the password dialog.
        subKey(frm, Keys.ShiftKey)
        subKey(frm, Keys.F1)
        ' 1111 is refused for staff 2 with one error, then the search opens a second time; it
        ' picks 1 and the header keeps the first staff member's name.
        Assert.Equal("パスワードが違います。担当者入力できません", glstMsg.Single())
        Assert.Equal(2, intCount)
        Assert.Equal("山田 太郎", frm.CntHP.mcntHP_NAME(9))
        gdicAnswer(GetType(FrmPassWard.frmPassW)) = Sub(f) subPass(f, "1234")
        intCount = 0
        subKey(frm, Keys.ShiftKey)
        subKey(frm, Keys.F1)
        ' With 1234, staff 2 is accepted on the first search, and glngIni担当者 becomes 2.
        Assert.Equal("佐藤 花子", frm.CntHP.mcntHP_NAME(9))
        Assert.Equal(2L, glngIni担当者)
    End Sub

    <Fact> Public Sub 画面設定を保存し読み直して反映する()
        Dim frm As frmYA0703 = fncStart()
        gdicAnswer(GetType(frmYA0703_設定)) = Sub(f)
                                                 Dim dlg As frmYA0703_設定 = CType(f, frmYA0703_設定)
                                                 ' Row 2 of the item grid gets a new label in column
                                                 ' 0 and a default value of 77 in column 6, then OK
                                                 ' is pressed.
                                                 dlg.dgv項目.Rows(2).Cells(0).Value = "棚番:"
                                                 dlg.dgv項目.Rows(2).Cells(6).Value = "77"
                                                 dlg.btnOK.PerformClick()
                                             End Sub
        subKey(frm, Keys.ShiftKey)
        ' Shift then F5 opens the settings dialog; afterwards the form shows the saved label and
        ' default.
        subKey(frm, Keys.F5)
        Assert.Equal("棚番:", frm.lblTana.Text)
        Assert.Equal("77", frm.txtTana.Text)
        ' The saved entry keeps the comma layout, with 77 right-aligned in an eight-character
        ' field.
        Assert.Contains("<Xml棚番号>棚番:,0001,0000,0002,0001,00001,      77,", IO.File.ReadAllText(IO.Path.Combine(gstrAPL_PATH, "INI", "YA0703_棚卸入力.xml")))
    End Sub

    <Fact> Public Sub 店舗と担当者を検索とコンボで選ぶ()
        Dim frm As frmYA0703 = fncStart()
        gdicAnswer(GetType(FrmMs_Get.frmMs_Get)) = Sub(f) subChoose(f, 0, "2")
        ' Home in the store box opens the master search; choosing 2 fills the code and the store
        ' name.
        subKey(frm.txtTenpo, Keys.Home)
        Assert.Equal("2", frm.txtTenpo.Text)
        Assert.Equal("駅前店", frm.lblTenpoNM.Text)
        frm.cboTanto.SelectedIndex = 1
        ' The handler is invoked by reflection because setting SelectedIndex in code does not
        ' raise SelectionChangeCommitted; index 1 is staff 2.
        fncInvoke(frm, "cboTanto_SelectionChangeCommitted", frm.cboTanto, EventArgs.Empty)
        Assert.Equal("2", frm.txtTanto.Text)
        Assert.Equal("佐藤 花子", frm.lblTantoNM.Text)
        frm.txtTenpo.Text = "9"
        ' Validated is invoked directly so that the unknown store 9 is looked up and shown as 未登録.
        fncInvoke(frm, "txtTenpo_Validated", frm.txtTenpo, EventArgs.Empty)
        Assert.Equal("未登録", frm.lblTenpoNM.Text)
    End Sub

    <Fact> Public Sub カレンダーで日付を選ぶ()
        Dim frm As frmYA0703 = fncStart()
        gdicAnswer(GetType(FrmMCalender.frmMCalender)) = Sub(f)
                                                             ' The dialog's MonthCalendar is set and its accept
                                                             ' button pressed; Home in the date box opens it, and
                                                             ' the chosen day appears as yyyy/MM/dd.
                                                             fncFind(Of MonthCalendar)(f).SetDate(#12/1/2026#)
                                                             CType(f.AcceptButton, Button).PerformClick()
                                                         End Sub
        subKey(frm.txtSDate, Keys.Home)
        Assert.Equal("2026/12/01", frm.txtSDate.Text)
    End Sub

    <Fact> Public Sub 商品検索の複数選択で明細を足す()
        Dim frm As frmYA0703 = fncStart()
        ' Multi-select lets the product search return several codes; with the input row 1 active,
        ' Home adds both codes as rows 1 and 2 and moves the "*" row to 3.
        gblnMultiSelect = True
        subHeader()
        subLine(0, "4901234567894", "3")
        gdicAnswer(GetType(FrmSyohn_Select.frmSyohn_Select)) = Sub(f) subChoose(f, 0, "4901234567801", "4901234567818")
        frm.mrsMEISAI.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)
        subKey(frm.mrsMEISAI, Keys.Home)
        Assert.Equal(4, frm.mrsMEISAI.MaxMRows)
        Assert.Equal("マグカップ", frm.mrsMEISAI(1, "JAN_NM").Value)
        Assert.Equal("クッキー", frm.mrsMEISAI(2, "JAN_NM").Value)
        Assert.Equal("*", frm.mrsMEISAI.RowHeaders(3, 0, 0).Caption)
    End Sub

    <Fact> Public Sub Shiftで2頁目_項目とセルのガイド()
        Dim frm As frmYA0703 = fncStart()
        subKey(frm, Keys.ShiftKey)
        ' While Shift is held, the second key page shows a visible control captioned 担当者; the
        ' OnKeyUp call with Shift then leaves that state.
        Assert.Contains(frm.CntFP.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Control).Concat({c})), Function(c) c.Visible AndAlso c.Text = "担当者")
        fncInvoke(frm, "OnKeyUp", New KeyEventArgs(Keys.ShiftKey))
        frm.ActiveControl = frm.txtTana
        Assert.Equal("棚番号を入力して下さい。", frm.CntFP.mcntFPstrMsg)
        ' Down and Up move focus between the shelf and terminal boxes.
        subKey(frm, Keys.Down)
        Assert.Same(frm.txtTanmatu, frm.ActiveControl)
        subKey(frm, Keys.Up)
        Assert.Same(frm.txtTana, frm.ActiveControl)
        subHeader()
        subLine(0, "4901234567894", "3")
        ' Column 9 of row 0 is the cancel check; entering that cell shows its guide.
        frm.mrsMEISAI.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(0, 9, 0)
        frm.mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.ExitEditEnterItem)
        Assert.Equal("この行を取り消す（登録しない）場合、チェックして下さい", frm.CntFP.mcntFPstrMsg)
    End Sub
End Class
