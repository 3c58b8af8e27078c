' 仕事が拠って立つ規則・分岐・エラー経路のテスト (関連するものはまとめる)。
Public Class RuleTests
    Implements IDisposable

    ''' <summary>
    ''' Every test opens the screen through fncStart, so closing it here and restoring the INI files
    ''' keeps one test's form and setting edits out of the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        subClose()
    End Sub

    <Fact> Public Sub ヘッダーチェック_空欄_未登録の店舗と担当者_既存伝票()
        Dim frm As frmYA0703 = fncStart()
        subKey(frm, Keys.F6)
        ' Each header check is reached by leaving one field bad after fixing the earlier ones: an
        ' empty shelf first, then store 9, then staff 99. The order matters because only the last
        ' recorded message is asserted.
        frm.txtTenpo.Text = "1" : frm.txtTana.Text = ""
        subKey(frm.txtDenp, Keys.Enter)
        Assert.Equal("棚番号の入力がありません", glstMsg.Last)
        frm.txtTana.Text = "10" : frm.txtTenpo.Text = "9"
        subKey(frm.txtDenp, Keys.Enter)
        Assert.Equal("棚卸店舗番号の登録がありません", glstMsg.Last)
        frm.txtTenpo.Text = "1" : frm.txtTanto.Text = "99"
        subKey(frm.txtDenp, Keys.Enter)
        Assert.Equal("担当者番号の登録がありません", glstMsg.Last)
        ' None of the refused headers may open the detail sheet, so it stays at zero rows.
        Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
        frm.txtTanto.Text = "1"
        ' Slip 3 is saved first, so entering header 3 again in new mode must be refused.
        subNewSlip("3", "4901234567894", "1")
        subHeader("3")
        Assert.Equal("既にこの伝票はあります。 処理を中止します。", glstMsg.Last)
        Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
    End Sub

    <Fact> Public Sub 明細は最大行数まで_未登録の商品コードは止まる()
        Dim frm As frmYA0703 = fncStart()
        ' Lowering the line limit to 1 lets the second row hit the limit after one valid line.
        gintMAX伝票行 = 1
        subHeader()
        subCell(0, "JAN", "9999999")
        Assert.Equal(gstrMsg商品未登録, glstMsg.Last)
        ' The unregistered code opens no extra input row, so the count stays at 1.
        Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
        subLine(0, "4901234567894", "1")
        Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
        subCell(1, "JAN", "4901234567801")
        Assert.Equal("登録は最大 1行までです。  追加出来ません。", glstMsg.Last)
        Assert.Equal(2, frm.mrsMEISAI.MaxMRows)
        ' gudtMeisai is indexed from 1 for sheet row 0, so element 2 is the refused second row,
        ' which must hold no code.
        Assert.Equal(0L, gudtMeisai(2).lngJAN)
    End Sub

    <Fact> Public Sub 税区分_0と1は税込計算_マスター単価はマスターの税込_2はそのまま_端数処理()
        Dim frm As frmYA0703 = fncStart()
        subHeader()
        subLine(0, "4901234567818", "1")     ' 税区分 0、マスター 200 / 216
        subLine(1, "4901234567801", "1")     ' 税区分 2
        subLine(2, "4901234567894", "1")     ' 税区分 9 → 部門 1
        subCell(0, "DKIN", "205")
        ' Tax division 0 with the default rounding adds a truncated tax to the entered 205, which
        ' gives 225.
        Assert.Equal(225D, gudtMeisai(1).decDKINS)         ' 切捨 20.5 → 20
        subCell(0, "DKIN", "200")
        ' 200 equals the master unit price, so the master's tax-included 216 is taken instead of a
        ' computed 220.
        Assert.Equal(216D, gudtMeisai(1).decDKINS)         ' マスター単価ならマスターの税込
        gint端数処理 = 1
        ' With rounding mode 1 the tax is rounded half up, so 405 plus 41 gives 446.
        subCell(0, "UKIN", "405")
        Assert.Equal(446D, gudtMeisai(1).decUKINS)         ' 四捨五入 40.5 → 41
        gint端数処理 = 2
        ' Rounding mode 2 rounds up. Sheet row 2 is the division-9 item on gudtMeisai(3), and 1001
        ' plus 101 gives 1102.
        subCell(2, "DKIN", "1001")
        Assert.Equal(1102D, gudtMeisai(3).decDKINS)        ' 切上 100.1 → 101
        ' Division 2 keeps the entered price unchanged. With quantity 1, decUKEIS is expected to
        ' equal it too.
        subCell(1, "UKIN", "350")
        Assert.Equal(350D, gudtMeisai(2).decUKINS)
        Assert.Equal(350D, gudtMeisai(2).decUKEIS)
    End Sub

    <Fact> Public Sub セット展開_構成商品が無ければ何も書かない_名称はバイト数で切る()
        Dim frm As frmYA0703 = fncStart()
        ' Codes 7701 and 7702 fall in the 7700–7799 range that fncStart deletes, so these rows do
        ' not outlive the test.
        fncSQL("INSERT INTO syohn (kaisya, tenpo, cd, nm, bumon, setkub, color) VALUES (1, 1, 7701, '壊れセット', 20, 1, ''), (1, 1, 7702, '長色名', 20, 0, 'ライトブルー系')")
        ' Set 7701 lists one component, 7799, which has no product row, so expanding the set fails
        ' the run-time check.
        fncSQL("INSERT INTO setmf (kaisya, tenpo, cd, gyo, jan, kosu) VALUES (1, 1, 7701, 1, 7799, 1)")
        subNewSlip("", "7701", "2")
        Assert.Equal("実行時のデータチェックで失敗しました。 処理を中止します。", glstMsg.Last)
        ' The failed check must abort the whole save, so tnatz stays empty.
        Assert.Equal(0L, CLng(fncSQL("SELECT count(*) FROM tnatz")))
        subKey(frm, Keys.F3)
        gblnColorNameType = True
        subNewSlip("", "7702", "1")
        ' With gblnColorNameType set, the stored color name is expected to be the shortened
        ' 'ライトブル', not the full text.
        Assert.Equal("ライトブル", fncSQL("SELECT coloname FROM tnatz"))
    End Sub

    <Fact> Public Sub 変更_キーが変われば付け替え_付け替え先が在れば中止()
        Dim frm As frmYA0703 = fncStart()
        subNewSlip("11", "1001", "1")
        subNewSlip("12", "4901234567894", "1")
        subKey(frm, Keys.F7)
        frm.txtTenpo.Text = "1" : frm.txtDenp.Text = "11"
        ' F7 then Enter loads slip 11 in change mode. The number is then edited so that saving
        ' moves the slip.
        subKey(frm.txtDenp, Keys.Enter)
        frm.txtDenp.Text = "12"
        subKey(frm, Keys.F12)
        ' Number 12 already exists, so the move is refused and both slips stay as they were.
        Assert.StartsWith("主要項目(画面上部の内容）が変更されていますが、既にこの伝票は在ります。", glstMsg.Last)
        frm.txtDenp.Text = "13"
        subKey(frm, Keys.F12)
        Assert.Equal("伝票番号 :   13 を変更登録しました。", frm.CntFP.mcntFPstrMsg)
        ' The query lists slip:seq:row count. Slip 12 keeps its single row, the moved slip now
        ' appears under 13 with three rows, and nothing is left under 11.
        Assert.Equal("12:1:1 13:1:3", fncSQL("SELECT string_agg(denp || ':' || seq || ':' || n, ' ' ORDER BY denp) FROM (SELECT denp, seq, count(*) n FROM tnatz GROUP BY denp, seq) x"))
    End Sub

    <Fact> Public Sub 伝票の件数_0件と複数件は読まない()
        Dim frm As frmYA0703 = fncStart()
        subKey(frm, Keys.F7)
        frm.txtTenpo.Text = "1" : frm.txtDenp.Text = "21"
        subKey(frm.txtDenp, Keys.Enter)
        Assert.Equal("この棚卸伝票はありません。" & vbCrLf & "処理を中止します", glstMsg.Last)
        ' Two rows with seq 1 and 2 under slip 21 make the lookup match more than one slip.
        fncSQL("INSERT INTO tnatz (kaisya, tenpo, kubn, htno, denp, seq, line, jan) VALUES (1, 1, 1, 1, 21, 1, 1, 1001), (1, 1, 1, 1, 21, 2, 1, 1001)")
        subKey(frm.txtDenp, Keys.Enter)
        Assert.StartsWith("この棚卸伝票は複数あります。", glstMsg.Last)
        Assert.Equal(0, frm.mrsMEISAI.MaxMRows)
    End Sub

    <Fact> Public Sub 起動時に未登録の担当者なら選ばれるまで担当者検索()
        Dim intCount As Integer = 0
        Dim strXml As String = IO.Path.Combine(gstrAPL_PATH, "INI", "共通設定.xml")
        ' Opening once lets subRestoreIni record the original common settings, so this edit is
        ' undone by Dispose.
        fncStart().Close()
        ' Setting the stored staff to 0 makes startup find no registered staff.
        IO.File.WriteAllText(strXml, IO.File.ReadAllText(strXml).Replace("<Xml担当者>1<", "<Xml担当者>0<"))
        gdicAnswer(GetType(FrmMs_Get.frmMs_Get)) = Sub(f)
                                                         intCount += 1
                                                         ' The first search dialog is cancelled and the
                                                         ' second picks staff 1. A count of 2 shows that the
                                                         ' search reopens after a cancel.
                                                         If intCount = 1 Then CType(f.CancelButton, Button).PerformClick() Else subChoose(f, 0, "1")
                                                     End Sub
        gobjCommDB = Nothing
        gfrm = New frmYA0703()
        gfrm.Show()
        subPump()
        Assert.Equal(2, intCount)
        Assert.Equal("山田 太郎", gfrm.CntHP.mcntHP_NAME(9))
    End Sub

    <Fact> Public Sub Fキーは有効な時だけ_変更パスワード違いは新規のまま_日付エラーで留まる()
        Dim frm As frmYA0703 = fncStart()
        ' F12 on the fresh screen must neither save nor show a message.
        subKey(frm, Keys.F12)
        Assert.Equal(0L, CLng(fncSQL("SELECT count(*) FROM tnatz")))
        Assert.Empty(glstMsg)
        gintIni伝票変更Pass = 1
        ' Change mode now needs a password, and the answer gives the wrong one, so F7 must leave
        ' the screen in new mode.
        gdicAnswer(GetType(FrmPassWard.frmPassW)) = Sub(f) subPass(f, "1111")
        subKey(frm, Keys.F7)
        Assert.Equal(処理Mode.新規, genmMode)
        Assert.Equal(gstr新規処理, frm.lbl処理区分.Text)
        subHeader()
        subKey(frm, Keys.F6)
        subKey(frm, Keys.F8)
        Assert.Equal(1, frm.mrsMEISAI.MaxMRows)
        Assert.Equal(処理Mode.新規, genmMode)
        ' Month 13 is invalid. OnValidating is invoked directly so that the cancel flag can be
        ' inspected.
        frm.txtSDate.Text = "20261332"
        Dim e As New System.ComponentModel.CancelEventArgs()
        fncInvoke(frm.txtSDate, "OnValidating", e)
        Assert.Equal("入力の日付が正しくありません", glstMsg.Last)
        Assert.True(e.Cancel)
        Assert.True(frm.txtSDate.NnsErrValue)
    End Sub

    <Fact> Public Sub 画面設定のキャンセルは何も変えない()
        Dim frm As frmYA0703 = fncStart()
        Dim strXml As String = IO.Path.Combine(gstrAPL_PATH, "INI", "YA0703_棚卸入力.xml")
        Dim strBefore As String = IO.File.ReadAllText(strXml)
        gdicAnswer(GetType(frmYA0703_設定)) = Sub(f)
                                                 ' The settings dialog edits a label and then
                                                 ' cancels. The label, the in-memory item data and
                                                 ' the file must all stay unchanged.
                                                 CType(f, frmYA0703_設定).dgv項目.Rows(2).Cells(0).Value = "棚番:"
                                                 CType(f, frmYA0703_設定).btnCancel.PerformClick()
                                             End Sub
        subKey(frm, Keys.ShiftKey)
        subKey(frm, Keys.F5)
        Assert.Equal("棚番号 :", frm.lblTana.Text)
        Assert.Equal("棚番号 :", gudt項目Data(KeyCtrl.棚番号).strName)
        Assert.Equal(strBefore, IO.File.ReadAllText(strXml))
    End Sub
End Class
