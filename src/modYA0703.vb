''' <summary>
''' 棚卸入力 (YA0703) の共通モジュール: 起動、運用設定、マスター表、共通関数。
''' </summary>
Module modYA0703

    '=== 処理モード
    Public Enum 処理Mode
        新規
        変更
        削除
    End Enum

    '=== 画面のキー項目 (値は gudt項目Data の添字 2～8 と一致させる)
    Public Enum KeyCtrl
        店舗 = 2
        担当者
        棚番号
        端末番号
        棚卸日付
        棚卸時間
        伝票番号 = 8
    End Enum

    '=== 運用XMLの1項目 (名称,表示Level,初期化,TabIndex,TabStop,Focus,初期値,メモ1,メモ2)
    Public Structure 項目
        Public strName As String
        Public intLevel As Integer
        Public intInit As Integer
        Public intIndex As Integer
        Public intTabStop As Integer
        Public intFocus As Integer
        Public strNewSet As String
        Public strMemo1 As String
        Public strMemo2 As String
    End Structure
    ''' <summary>
    ''' Upper bound 8 gives indices 0 to 8, so each KeyCtrl value (2 to 8) indexes it directly, as
    ''' frmYA0703_設定 does.
    ''' </summary>
    Public gudt項目Data(8) As 項目

    '=== 明細 (1 から使用、0 は未使用)
    Public gudtMeisai() As clsTNAT.ClsTNAT.Data_M
    Public gudtIniValue() As clsTNAT.ClsTNAT.Data_M
    Public gintReadMax As Integer

    '=== プログラム情報
    Public gstrPGMID As String = "YA0703"
    Public gstrName As String = "棚卸入力"
    Public gstrVER As String = ""
    ''' <summary>
    ''' Set once, when the module is first used, to the folder of the running assembly file.
    ''' </summary>
    Public gstrAPL_PATH As String = IO.Path.GetDirectoryName(GetType(modYA0703).Assembly.Location)

    '=== 共通設定 (fncStartMain)
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintIni端末 As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIni処理店舗 As Integer = 99999          ' 99999 = 店舗固定なし
    Public gintIni伝票変更Pass As Integer              ' 0 = パスワードなし
    Public gintIni伝票削除Pass As Integer
    Public gblnIni実行chk As Boolean                   ' F12 実行前の確認
    Public gintIni下代表示 As Integer                  ' 0 = 下代列を隠す

    '=== システム設定 (fncInitDB)
    Public gblnUpdateHedda As Boolean                  ' 変更時のヘッダー変更可
    Public gintMAX伝票行 As Integer
    Public gintSyohnTenpoLock As Integer               ' 1 = 商品は店舗 0
    Public gblnColorNameType As Boolean                ' True = カラー名は商品マスター
    Public gblnSizeNameType As Boolean                 ' True = サイズ名は商品マスター
    Public gblnMultiSelect As Boolean
    Public gint端数処理 As Integer                     ' 0 切捨, 1 四捨五入, 2 切上
    Public gdec消費税率 As Decimal                     ' %

    Public genmMode As 処理Mode
    Public gblnFlgGuidMsg残す As Boolean

    '=== 処理区分の色と表示
    Public ReadOnly gcolB新規 As Color = Color.FromArgb(224, 255, 224)
    Public ReadOnly gcolF新規 As Color = Color.DarkGreen
    Public ReadOnly gcolB変更 As Color = Color.FromArgb(255, 255, 192)
    Public ReadOnly gcolF変更 As Color = Color.DarkBlue
    Public ReadOnly gcolB削除 As Color = Color.FromArgb(255, 224, 224)
    Public ReadOnly gcolF削除 As Color = Color.DarkRed
    Public ReadOnly gcolBフリー As Color = Color.LightGray
    Public ReadOnly gcolFフリー As Color = Color.Black
    Public ReadOnly gcolB印字 As Color = Color.LightGray
    Public ReadOnly gcolF印字 As Color = Color.Black
    Public Const gstr新規処理 As String = "新規登録"
    Public Const gstr変更処理 As String = "変更登録"
    Public Const gstr削除処理 As String = "削除"
    Public Const gstrMsg商品未登録 As String = "商品コードが未登録です。"
    Public Const gstrMsg部門未登録 As String = "部門コードが未登録です。"

    '=== マスター表 (列 CD, NM)
    Public gdtbTENPO As DataTable
    Public gdtbTANTO As DataTable
    Public gdtbBUMON As DataTable
    Public gdtbCOLOR As DataTable

    '=== 部品
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public gobjTNATZ As clsTNAT.ClsTNAT
    Public gobjSYOHN As clsSYOHN.mclsSYOHN
    Public gobjBumon As clsBUMON.mclsBUMON
    Public gobjSETMF As clsSETMF.mclsSETMF
    Public gobjTanto As clsTANTO.mclsTANTO
    Public gobjPassWord As FrmPassWard.frmPassW
    Public gFrmSyohn_Select As FrmSyohn_Select.frmSyohn_Select
    Public gFrmMs_Get As FrmMs_Get.frmMs_Get
    Public mobjDENP_Get As FrmDENP_Get.frmDENP_Get
    Public mFrmMCalender As FrmMCalender.frmMCalender

    ' 単独起動
    Public Sub Main()
        ' Application.Run makes frmYA0703 the main form and returns only after that form closes.
        Application.Run(New frmYA0703())
    End Sub

    ' 共通設定の取込。False ならプログラム終了
    Public Function fncStartMain() As Boolean
        ' gobjCommDB must already be assigned. If it is Nothing, or any setting fails CInt/CLng
        ' (for example an empty string), the exception is caught and False is returned. Settings
        ' read before the failure keep their new values.
        Try
            With gobjCommDB.Xml初期設定
                gintIni会社 = CInt(.Xml会社)
                gintIni店舗 = CInt(.Xml店舗)
                gintIni端末 = CInt(.Xml端末)
                glngIni担当者 = CLng(.Xml担当者)
                gintIni担当Level = CInt(.Xml担当Level)
                gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast & ""
                gintIni処理店舗 = CInt(.Xml処理店舗)
                gintIni伝票変更Pass = CInt(.Xml伝票変更Pass)
                gintIni伝票削除Pass = CInt(.Xml伝票削除Pass)
                ' Any nonzero number turns the check on.
                gblnIni実行chk = (CInt(.Xml実行chk) <> 0)
                gintIni下代表示 = CInt(.Xml下代表示)
            End With
        Catch ex As Exception
            MessageBox.Show("共通設定情報の取得エラー" & vbNewLine & "プログラムを終了します", _
                            "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
        Return True
    End Function

    ' システム設定の読込と DB 部品の作成。エラー時はその内容を返す
    Public Function fncInitDB() As String
        ' fncStartMain must run first, because the query filters on gintIni会社. The shared
        ' connection is opened if needed and left open for the components created below.
        Dim cnn As Npgsql.NpgsqlConnection = gobjCommDB.mcnnMate
        Try
            If cnn.State <> ConnectionState.Open Then cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand("SELECT updatehedda, maxgyo, syohntenpolock, colornametype," & _
                    " sizenametype, multiselect, hasu, taxritu FROM system WHERE kaisya = @kaisya", cnn)
                cmd.Parameters.AddWithValue("kaisya", gintIni会社)
                Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                    ' Only the first matching row is read. Returning here still disposes the
                    ' reader and the command through their Using blocks.
                    If Not rdr.Read() Then Return "システム設定がありません (会社 " & gintIni会社 & ")"
                    ' Flags are stored as integers, and only 1 gives True. A NULL in any column
                    ' makes GetInt32 or GetDecimal throw, and that message is returned.
                    gblnUpdateHedda = (rdr.GetInt32(0) = 1)
                    gintMAX伝票行 = rdr.GetInt32(1)
                    gintSyohnTenpoLock = rdr.GetInt32(2)
                    gblnColorNameType = (rdr.GetInt32(3) = 1)
                    gblnSizeNameType = (rdr.GetInt32(4) = 1)
                    gblnMultiSelect = (rdr.GetInt32(5) = 1)
                    gint端数処理 = rdr.GetInt32(6)
                    ' taxritu is a percentage (10 means 10 %) that fncGet税込額 uses.
                    gdec消費税率 = rdr.GetDecimal(7)
                End Using
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try

        ' These lines are outside the Try, so a failure here reaches the caller as an exception
        ' instead of as returned text. They run only after the settings row was read.
        gobjTNATZ = New clsTNAT.ClsTNAT(cnn)
        gobjSYOHN = New clsSYOHN.mclsSYOHN(cnn)
        gobjBumon = New clsBUMON.mclsBUMON(cnn)
        gobjSETMF = New clsSETMF.mclsSETMF(cnn)
        gobjTanto = New clsTANTO.mclsTANTO(cnn)
        gobjPassWord = New FrmPassWard.frmPassW
        gFrmSyohn_Select = New FrmSyohn_Select.frmSyohn_Select(cnn)
        gFrmMs_Get = New FrmMs_Get.frmMs_Get(cnn)
        mobjDENP_Get = New FrmDENP_Get.frmDENP_Get
        mFrmMCalender = New FrmMCalender.frmMCalender
        Return ""
    End Function

    ' マスター表からコードの名称を返す。無い時 (表の未作成を含む) は "未登録"
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        ' The scan runs in table order, so with duplicate codes the first row wins. Both sides go
        ' through CLng: objCD "12.7" is numeric and becomes 13, so it matches CD 13. Nothing or
        ' "abc" skips the scan.
        If dtb IsNot Nothing AndAlso IsNumeric(objCD) Then
            For Each row As DataRow In dtb.Rows
                If CLng(row("CD")) = CLng(objCD) Then Return row("NM").ToString
            Next
        End If
        Return "未登録"
    End Function

    ' 日付・時刻・数値の文字列を数値に ("2026/12/15" → 20261215, "13:45" → 1345)。空・数値以外は 0
    Public Function fncCheck_CInt(ByVal strText As String) As Integer
        ' A value beyond Integer range, such as "9999999999", makes CInt throw OverflowException
        ' instead of returning 0.
        Return CInt(fncCheck_CLng(strText))
    End Function

    Public Function fncCheck_CLng(ByVal strText As String) As Long
        ' Every slash and colon is removed wherever it stands, so only zero-padded text keeps its
        ' meaning: "2026/01/05" gives 20260105, but "2026/1/5" gives 202615.
        Dim strWork As String = Replace(Replace(strText & "", "/", ""), ":", "")
        ' IsNumeric also accepts signs and decimals: "-5" gives -5, and "12.5" gives 12 because
        ' CLng rounds half to even.
        If IsNumeric(strWork) Then Return CLng(strWork)
        Return 0
    End Function

    ' その他名称 (区分 6 = サイズ) の名称
    Public Function fncGetSIZE_NM(ByVal intKUBN As Integer, ByVal intCD As Integer) As String
        ' This queries the database on every call and passes no combo box, so only the returned
        ' table is filled. intKUBN is passed through unchanged.
        Dim dtb As DataTable = Nothing
        modYA0703MF_Get.subMF_Index_Get_その他名(dtb, intKUBN, Nothing)
        Return fncGetNM_MyTable(dtb, intCD)
    End Function

    ' 税込額 = 金額 + 税額 (税額の端数は gint端数処理 に従う。部門別の税率は持たない)
    Public Function fncGet税込額(ByVal dec金額 As Decimal, ByVal int端数処理 As Integer, ByVal intBUMON As Integer) As Decimal
        ' Example at 10 %: 1234 gives a tax of 123.4. Mode 1 and any unlisted mode give 123 (total
        ' 1357), and mode 2 gives 124 (total 1358).
        Dim dec税額 As Decimal = dec金額 * gdec消費税率 / 100
        Select Case int端数処理
            Case 1
                dec税額 = Math.Round(dec税額, 0, MidpointRounding.AwayFromZero)
            Case 2
                ' Ceiling is applied to the absolute value, so negative amounts also round away
                ' from zero: -123.4 becomes -124.
                dec税額 = Math.Sign(dec税額) * Math.Ceiling(Math.Abs(dec税額))
            Case Else
                ' Truncate moves toward zero for both signs: -123.4 becomes -123.
                dec税額 = Math.Truncate(dec税額)
        End Select
        Return dec金額 + dec税額
    End Function

    ' Shift-JIS で intMaxByte バイト以内に切り詰める (文字の途中では切らない)
    Public Function fncTrimByteSize(ByVal str As String, ByVal intMaxByte As Integer) As String
        ' Code page 932 counts a half-width character as 1 byte and a full-width character as 2.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim strWork As String = str & ""
        ' One UTF-16 character is dropped per pass until the byte count fits, so a double-byte
        ' character is never cut in half. For example, "あいう" with intMaxByte 5 becomes "あい" (4
        ' bytes). Nothing becomes an empty string.
        Do While enc.GetByteCount(strWork) > intMaxByte
            strWork = strWork.Substring(0, strWork.Length - 1)
        Loop
        Return strWork
    End Function

    ' 商品コード (JAN) の形式チェック: 数字 1～13 桁。違う時は blnCancel でなければメッセージ
    Public Function fncCheckJAN_Tool(ByVal strText As String, ByVal blnCancel As Boolean) As Boolean
        ' Only ASCII digits match, so full-width digits fail. Empty text fails because at least
        ' one digit is required, and leading zeros such as "0123" pass.
        If System.Text.RegularExpressions.Regex.IsMatch(strText & "", "^[0-9]{1,13}$") Then Return True
        If Not blnCancel Then
            MessageBox.Show("商品コードは 13桁以内の数字で入力して下さい。", "確認", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return False
    End Function

    ' カレンダーで日付を選び yyyy/MM/dd で書き戻す
    Public Sub subShowCalendar(ByVal txt As Control)
        Dim dte As Date
        ' Empty or unparsable text starts the calendar on today.
        If Not Date.TryParseExact(txt.Text, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, dte) Then
            dte = Today
        End If
        mFrmMCalender.mdteDate = dte
        mFrmMCalender.ShowDialog()
        ' The text is replaced only when the dialog reports a selection through mblnOutFlag, so
        ' closing without choosing leaves it unchanged.
        If mFrmMCalender.mblnOutFlag Then txt.Text = Format(mFrmMCalender.mdteDate, "yyyy/MM/dd")
    End Sub

End Module
