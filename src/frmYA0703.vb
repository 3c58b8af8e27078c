' Windows form for entering, changing and deleting one stock-take slip. The slip has a header of
' store, staff, shelf, terminal, date, time and slip number, and a grid of product lines with
' quantity and two unit prices. Startup loads a screen-layout XML into gudt項目Data, sets up the
' header and function-key panels, then loads masters and signs in a staff member. genmMode decides
' the colours, which keys are on and what F12 does. Grid row r is mirrored in gudtMeisai(r + 1),
' with a last empty entry row marked "*". F12 hands the lines, set items expanded into components,
' to gobjTNATZ for insert, update or delete.
Option Explicit On

Imports GrapeCity.Win.ElTabelle

Public Class frmYA0703

    'XMLファイル名
    Private Const C_FILE_MyXML As String = "\INI\YA0703_棚卸入力.xml"

    '=== ファンクション・キー
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' The panel slots for 担当 and 設定 (13 and 17) are 12 above the key numbers on their labels, "F1
    ''' " and "F5 " in subInit_FuncPanel. frmYA0703_KeyDown maps the keyboard keys F1 to F24 onto
    ''' slots 1 to 24, and CntFP_cntFkey_Down branches on these slot numbers.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const Fフリー As Integer = 5
    Private Const F新規 As Integer = 6
    Private Const F変更 As Integer = 7
    Private Const F削除 As Integer = 8
    Private Const F印刷 As Integer = 9
    Private Const F検索 As Integer = 11
    Private Const F実行 As Integer = 12
    Private Const F担当 As Integer = 13
    Private Const F設定 As Integer = 17

    ''' <summary>
    ''' Index matches the function-key panel slot, 0 to 24. subInit_FuncPanel fills it from the
    ''' panel, later code edits it, and subFkey_Function pushes slots 1 to 24 back. A change here
    ''' shows on the panel only after that call.
    ''' </summary>
    Private mblnFkeyUse(24) As Boolean

    ''' <summary>
    ''' While True, the lookups in subTANTO_Get, fncGetNM and mrsMEISAI_Validated are skipped and
    ''' the JAN error message is not shown. It is raised around code that sets fields or moves focus
    ''' itself, and set back to False afterwards.
    ''' </summary>
    Private mblnChk_Cancel As Boolean                 '  チェックのキャンセル
    ''' <summary>
    ''' Set True before a staff or name check and cleared only when the value is accepted, so it
    ''' stays True when the check is skipped or fails.
    ''' </summary>
    Private mblnERR_On As Boolean                     '  エラー有り

    ''' <summary>
    ''' True only while the Up key is moving focus backwards in frmYA0703_KeyDown.
    ''' </summary>
    Private blnFlgUpKey As Boolean                                  '  キー操作フラグ
    ''' <summary>
    ''' Indexed by KeyCtrl values and filled in subInit_HeadPanel. The loops from KeyCtrl.店舗 to
    ''' KeyCtrl.伝票番号 assume those values are contiguous and no higher than 8.
    ''' </summary>
    Private mctrlKey(8) As Control                  ' フォーム上のキー部コントロールを定義

    '運用XML定義データの構造を定義
    Public Structure XmlData
        ''' <summary>
        ''' XmlSerializer maps each public field to an element of the same name, so renaming a field
        ''' stops the existing file from filling it. The seven key-item fields each hold one comma
        ''' line built by fncMake1Line.
        ''' </summary>
        Public Xml名称 As String
        Public XmlTitle As String
        Public XmlMyPrinter As String
        Public Xml店舗 As String
        Public Xml担当者 As String
        Public Xml棚番号 As String
        Public Xml端末番号 As String
        Public Xml棚卸日付 As String
        Public Xml棚卸時間 As String
        Public Xml伝票番号 As String
    End Structure
    ''' <summary>
    ''' Holds the raw strings read from the XML file. subXml_to_項目Data splits them into gudt項目Data,
    ''' which the rest of the form reads. subSaveMyXML rewrites the seven item lines and keeps the
    ''' title, printer and name from the last read.
    ''' </summary>
    Private mXml画面定義 As XmlData                '運用XMLデータ格納エリア

    ' cls_YA0703　メニューから呼ばれた
    Private mblnDoubleAction As Boolean = False     '  実行ボタンが連続して押されないようにフラグ設定
    ''' <summary>
    ''' True when a shared mclsCommDB came in through a constructor. In that case the form logs its
    ''' start, and it leaves the connection open on exit.
    ''' </summary>
    Private mblnCalledFromMenu As Boolean = False                               '　メニューから呼ばれるか

    ''' <summary>
    ''' Decided in Load from the clsCommDB.dll version and gintSYS_TYPE. When True, sub画面初期化(False)
    ''' disables the 設定 key.
    ''' </summary>
    Private mblnModeASP As Boolean = False          ' mblnModeASP　ASPモードか

    ' *** 変更・削除　関連　*** 
    Private mudtReadKey As clsTNAT.ClsTNAT.Data_Key         ' 変更・削除（変更）  検索時の棚卸キー情報を保存
    ''' <summary>
    ''' Set True by mrsMEISAI_Validated when a line check fails on a row that is not the last one.
    ''' </summary>
    Private mblnFlgMrsNG As Boolean                         '　棚卸明細("JAN")入力チェックＯＫ（行移動可）

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' The string argument is not used.
    ''' </summary>
    Public Sub New(ByVal strArg As String)
        Me.New()
    End Sub

    ''' <summary>
    ''' Puts the passed connection object into the shared gobjCommDB. Load treats a non-Nothing
    ''' value there as a start from the menu.
    ''' </summary>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()

        gobjCommDB = objCommDB
    End Sub

    ''' <summary>
    ''' Same as the one-argument form; the string is not used.
    ''' </summary>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        Me.New()

        gobjCommDB = objCommDB
    End Sub

    '------------------------------
    ' フォームロード
    '------------------------------
    Private Sub frmYA0703_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shown in header slot 2 by subInit_HeadPanel, so it has to be set before that call.
        gstrVER = "Ver " & Me.ProductVersion

        ' With no object passed in, a new one is created here and the form owns its connection,
        ' which FormClosed then closes.
        If gobjCommDB Is Nothing Then
            gobjCommDB = New clsCommDB.mclsCommDB
        Else
            gobjCommDB.mstrPGMID = gstrPGMID
            gobjCommDB.psbログ出力("起動")
            mblnCalledFromMenu = True
        End If

        ' 運用情報の読込処理
        genmMode = 処理Mode.新規  '起動モード設定

        ' On failure the End statement stops the process at once, and FormClosed does not run.
        If fncStartMain() = False Then
            End
        End If

        'プログラムの初期設定
        subXml_画面定義_Read()      ' 運用及び環境XMLの読込
        ' Must follow the XML read, because slot 0 takes the title from mXml画面定義.
        ' subInit_FuncPanel fills mblnFkeyUse before any code reads it.
        subInit_HeadPanel()
        subInit_FuncPanel(mblnFkeyUse)
        subSet_MrsPropaty()

        'ASPモードチェック
        mblnModeASP = False
        Dim objInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                                                                    gstrAPL_PATH & "\clsCommDB.dll")
        If New Version(objInfo.ProductMajorPart, objInfo.ProductMinorPart, _
                       objInfo.ProductBuildPart, objInfo.ProductPrivatePart) >= New Version(2, 0, 5, 0) Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                mblnModeASP = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs once the form is visible, so the "fetching" message from subInitDB is on screen during
    ''' master loading and staff sign-in. It first resets every key field, then pushes the start-up
    ''' key set.
    ''' </summary>
    Private Sub frmYA0703_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        sub画面初期化(True)
        subFkey_Function()

        CntHP.mcntHP_Disp()
        Me.Refresh()

        subInitDB()
    End Sub

    ''' <summary>
    ''' Writes the staff code, level and CSV path back into the shared settings before psb共通終了
    ''' writes the end-of-run information.
    ''' </summary>
    Private Sub frmYA0703_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' コマンド・ライン引数より
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '終了情報の書込み
        gobjCommDB.psb共通終了()
        ' A connection received from the menu belongs to the caller and is left open.
        If mblnCalledFromMenu = False Then gobjCommDB.mcnnMate.Close()
    End Sub


    ' 初期情報のＤＢ読み込み処理
    Private Sub subInitDB()
        ' mstrメッセージ処理
        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        ' Shows the wait message in the free slot and refreshes the panel at once, because the
        ' master loading below blocks the UI thread.
        CntFP.cntsubFP_Disp(Fフリー)
        CntFP.Refresh()

        Dim intBumon As Integer
        ' Any non-empty error text from fncInitDB shows a warning and then ends the process.
        Dim strERR As String = fncInitDB()

        If strERR <> "" Then
            MessageBox.Show( _
                strERR, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            End     ' プログラムを終了
        End If

        '店舗・担当者コンボボックスの初期化
        modYA0703MF_Get.subMF_Index_Get_Tenpo(cboTenpo)
        ' These fill the store and staff combos. The SelectionChangeCommitted handlers read
        ' gdtbTENPO and gdtbTANTO by combo index, so the item order has to match the table rows.
        modYA0703MF_Get.subMF_Index_Get_Tanto(cboTanto)

        '部門・カラー情報の取得
        modYA0703MF_Get.subMF_Index_Get_Bumon(Nothing)
        intBumon = 8
        modYA0703MF_Get.subMF_Index_Get_その他名(gdtbCOLOR, intBumon, Nothing)


        ' 担当者番号の入力　ＯＫ
        Call subTANTO_Get(False)
        ' Sign-in loop. subTANTO_Get(False) checks the code in header slot 8, and on an unknown
        ' code it opens the staff picker, whose -14 branch calls subTANTO_Get(True) with the
        ' password check. Only a passed check changes glngIni担当者, so the loop repeats until that
        ' code is positive.
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            Call subTANTO_Get(False)
        Loop
        CntHP.mcntHP_Disp()
        ' False keeps the start-up values. It resets only the fields whose intInit is positive,
        ' then switches on the normal function keys.
        sub画面初期化(False)  '  初期化時設定値は残す
        txtTanto.Text = glngIni担当者.ToString
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
        ' When gintIni処理店舗 is not 99999, the store comes from it and both store inputs are locked,
        ' so focus starts on staff instead.
        If gintIni処理店舗 <> 99999 Then
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            cboTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            txtTanto.Focus()
        Else
            txtTenpo.Focus()
        End If
        mblnChk_Cancel = False
    End Sub

    '-----------------------------------------------------------------------------
    '制御・ボタン関連
    '-----------------------------------------------------------------------------
    ' F-Keyローカル処理関数(起動時処理)
    Private Sub subFkey_Function()

        ' Slot 0 is not copied; it keeps the state subInit_FuncPanel gave it.
        For i As Integer = F終了 To 24
            CntFP.mcntFPintF_FUNC(i) = mblnFkeyUse(i)
        Next i

        CntFP.cntsubFP_Disp(F終了)
    End Sub


    ' フォーム全体の初期化処理
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)
        ' Raised so that the field texts set in subInit_KeyControl start no lookups. It is set
        ' back to False at the end.
        mblnChk_Cancel = True    '　DBチェック等しない

        ' キーコントロールの表示、初期化処理
        subInit_KeyControl(blnKeyInit)

        With Me
            lblTkosu.Text = "0"
        End With

        ' 処理区分設定
        sub処理区分画面設定(genmMode)

        ' *** フォーム全体の初期化処理（起動時以外）***
        If blnKeyInit = False Then
            With Me
                ' A loaded slip may have locked pnlKey (in delete mode, or when header edits are
                ' not allowed), and txtDenp Enter locks the store. Both are opened again here, the
                ' store only when no fixed store is set.
                If .pnlKey.Enabled = False Then
                    .pnlKey.Enabled = True
                End If

                If gintIni処理店舗 = 99999 AndAlso .txtTenpo.Enabled = False Then
                    .txtTenpo.Enabled = True
                    .cboTenpo.Enabled = True
                End If

            End With

            'ファンクションキーの今の決め方
            mblnFkeyUse(F終了) = True
            ' The idle key set: exit, cancel, the three mode keys and staff on, print off. F12
            ' stays off until a slip is started or loaded.
            mblnFkeyUse(F中止) = True
            mblnFkeyUse(F新規) = True
            mblnFkeyUse(F変更) = True
            mblnFkeyUse(F削除) = True
            mblnFkeyUse(F印刷) = False

            ' F-11　検索ボタンの設定
            If genmMode = 処理Mode.新規 Then
                mblnFkeyUse(F検索) = False
            Else
                mblnFkeyUse(F検索) = True
            End If

            ' sub処理区分Fkey設定 turns F12 on once txtDenp Enter starts or loads a slip.
            mblnFkeyUse(F実行) = False
            mblnFkeyUse(F担当) = True

            '' 実際のファンクションキーの設定に使用（End以外）
            mblnFkeyUse(F設定) = Not mblnModeASP

            ' F-Keyローカル処理関数
            subFkey_Function()

            ' The sheet and both line arrays are emptied together, so grid row r and gudtMeisai(r
            ' + 1) stay in step. ReDim(5) gives six zeroed entries, and fncCheckSet_MrsValue and
            ' subAdd_MrsGrid grow the arrays as rows are added.
            If mrsMEISAI.MaxMRows > 0 Then
                mrsMEISAI.Clear()               ' mrsMEISAIの全クリア値
                mrsMEISAI.MaxMRows = 0
            End If

            'ユーザー定義型配列｛変数｝の初期設定
            ReDim gudtMeisai(5)
            ReDim gudtIniValue(5)

        End If

        mblnChk_Cancel = False   '　DBチェック
    End Sub

    Private Sub frmYA0703_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim KeyCode As Keys = e.KeyCode

        Select Case KeyCode

            Case Keys.ShiftKey
                ' シフトキーを押すと"印刷"が表示されます。
                CntFP.cntsubFP_Disp(2)

                ' キーボードを直接押された場合の処理
            Case Keys.F1 To Keys.F24          'ファンクションキー
                ' The panel slot is the key's own number: F1 gives 1, F12 gives 12 and F13 gives
                ' 13.
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

            Case Keys.Up
                ' Up moves focus to the previous control everywhere except inside the grid, which
                ' handles arrows itself, and in txtTenpo.
                If Me.ActiveControl IsNot Me.mrsMEISAI Then
                    ' *** 明細行(最初の行)以外の場合、このキーアップはエラーになることがあるのでチェック
                    If Me.ActiveControl Is Me.txtTenpo Then Exit Sub
                    blnFlgUpKey = True
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    blnFlgUpKey = False
                End If

            ' Down moves to the next control except from the grid and from txtDenp. From txtDenp
            ' the grid is reached through its Enter handler, which prepares the first row.
            Case Keys.Down
                '処理日付でDownされると棚卸明細に飛ばない為の変更
                If Me.ActiveControl IsNot Me.mrsMEISAI AndAlso Me.ActiveControl IsNot Me.txtDenp Then
                    ' F-Keyローカル処理関数
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If

            Case Keys.PageUp

            Case Keys.PageDown

        End Select
    End Sub

    Private Sub frmYA0703_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.ShiftKey
                ' 印刷キーを離すと"戻る"が表示されます。
                CntFP.cntsubFP_Disp(F終了)
        End Select
    End Sub
    ''' <summary>
    ''' With e True and 終了, 中止 or 担当, the NnsTextBox exit check is turned off and mblnChk_Cancel
    ''' set, so leaving a field to press one of those keys runs no validation. With e False,
    ''' checking is turned back on.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
        ' ファンクションキーパネルからの制御
        '   F1:終了/F3:取消   ->  mblnChk_Cancel を キャンセル状態に
        '   F1/F3,担当者ボタン->  NnsTextBox 判定時 キャンセル
        If e = False Then
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        Else
            Select Case intI
                Case F終了, F中止, F担当
                    NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                    mblnChk_Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Receives panel slots from both mouse clicks and the KeyDown mapping. Each branch that
    ''' changes mblnFkeyUse calls subFkey_Function afterwards so the panel shows the change.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case F終了
                Me.Close()

            Case F中止
                sub画面初期化(False)
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(Fフリー)
                subSetFocus_KeyControl()

            ' Switching to 新規 blanks the slip number, so txtDenp Enter issues a fresh one. Search
            ' is turned off because it only opens existing slips.
            Case F新規
                genmMode = 処理Mode.新規
                sub処理区分画面設定(genmMode)
                txtDenp.Text = ""
                mblnFkeyUse(F検索) = False
                subFkey_Function()

            Case F変更
                ' パスワードチェックの後
                Dim nosyu_Pass As FrmPassWard.frmPassW = Nothing
                ' The password dialog opens only when the setting is positive. With 0, OrElse
                ' stops before nosyu_Pass is read, which is still Nothing then.
                If 0 < gintIni伝票変更Pass Then
                    nosyu_Pass = New FrmPassWard.frmPassW
                    nosyu_Pass.ShowDialog()
                End If
                If gintIni伝票変更Pass = 0 OrElse _
                        nosyu_Pass.DialogResult = Windows.Forms.DialogResult.Yes Then
                    genmMode = 処理Mode.変更
                    sub処理区分画面設定(genmMode)
                    ' *** ファンクションキーの設定
                    mblnFkeyUse(F検索) = True
                    subFkey_Function()
                    subSetFocus_KeyControl()
                End If

            Case F削除
                ' パスワードチェックの後
                Dim nosyu_Pass As FrmPassWard.frmPassW = Nothing
                ' Same password gate as 変更, using the delete setting.
                If 0 < gintIni伝票削除Pass Then
                    nosyu_Pass = New FrmPassWard.frmPassW
                    nosyu_Pass.ShowDialog()
                End If
                If gintIni伝票削除Pass = 0 OrElse _
                        nosyu_Pass.DialogResult = Windows.Forms.DialogResult.Yes Then
                    genmMode = 処理Mode.削除
                    sub処理区分画面設定(genmMode)
                    ' *** ファンクションキーの設定
                    mblnFkeyUse(F検索) = True
                    subFkey_Function()
                    subSetFocus_KeyControl()
                End If

            Case F検索
                ' Search opens a slip only in 変更 or 削除. The dialog fills the screen key and
                ' gobjTNATZ.mudtKey, then the data read and the display follow.
                If genmMode = 処理Mode.変更 Or genmMode = 処理Mode.削除 Then
                    If fnc検索_FrmDENP_GET() Then
                        If gobjTNATZ.FncTNATZ_DATA_Get() Then
                            sub表示_1伝票()
                        End If
                    End If
                End If

            Case F実行
                ' Blocks a second F12 while fnc実行処理 is still running. The flag is reset below,
                ' whatever the result.
                If mblnDoubleAction = True Then Exit Sub

                If fnc実行処理(genmMode) Then
                    ' After a new slip is saved the number is blanked, so the next Enter on
                    ' txtDenp assigns another one.
                    If genmMode = 処理Mode.新規 Then
                        txtDenp.Text = ""
                        txtDenp.Refresh()
                    End If
                    sub画面初期化(False)
                    ' Makes the next key-field GotFocus skip its guidance text, so the success
                    ' message stays in the panel.
                    gblnFlgGuidMsg残す = True
                    subSetFocus_KeyControl()
                End If
                mblnDoubleAction = False

            Case F担当
                ' -14 opens the staff picker. A choice there runs subTANTO_Get(True), which
                ' includes the password check.
                mblnChk_Cancel = False  ' NnsTextBox のチェックも有効にする
                fnc検索ByMasterGet(-14)
                CntFP.cntsubFP_Disp(F終了)

            Case F設定
                Dim 設定 As New frmYA0703_設定
                設定.ShowDialog()
                ' On Yes, gudt項目Data is written to the XML file, read back and applied to the
                ' controls, and all key fields are reset.
                If 設定.DialogResult = Windows.Forms.DialogResult.Yes Then
                    '設定画面で変更したものをMyXMLに書き出し
                    subSaveMyXML()
                    subXml_画面定義_Read()   ' 運用及び環境XMLの読込
                    subXml_to_項目Data()     ' 項目データへの格納
                    sub画面項目セット処理()    ' 各項目の表示属性、項目属性、初期値等の設定
                    sub画面初期化(True)
                End If
                設定 = Nothing

                CntFP.cntsubFP_Disp(F終了)
                subSetFocus_KeyControl()
        End Select

    End Sub

    ''' <summary>
    ''' The file is overwritten (append False) in the system default encoding, the same one
    ''' subXml_画面定義_Read uses to read it.
    ''' </summary>
    Private Sub subSaveMyXML()
        Dim strMyFILE_NAME As String = gstrAPL_PATH & C_FILE_MyXML
        Dim strmXML As New System.IO.StreamWriter( _
                                        strMyFILE_NAME, _
                                        False, _
                                        System.Text.Encoding.Default)
        Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
        ' Each key item becomes one comma line in the field order that sub各項目定義変換処理 reads back.
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目Data(KeyCtrl.店舗))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目Data(KeyCtrl.担当者))
        mXml画面定義.Xml棚番号 = fncMake1Line(gudt項目Data(KeyCtrl.棚番号))
        mXml画面定義.Xml端末番号 = fncMake1Line(gudt項目Data(KeyCtrl.端末番号))
        mXml画面定義.Xml棚卸日付 = fncMake1Line(gudt項目Data(KeyCtrl.棚卸日付))
        mXml画面定義.Xml棚卸時間 = fncMake1Line(gudt項目Data(KeyCtrl.棚卸時間))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目Data(KeyCtrl.伝票番号))
        'シリアル化して出力
        objSerializer.Serialize(strmXML, mXml画面定義)
        'ファイルを閉じる
        strmXML.Close()
    End Sub

    ' 処理区分画面設定処理(フォーム部)
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)
        ' Sets only colours, caption and grid edit mode; only 削除 makes the grid read-only.
        ' Function keys are set separately by the callers or by sub処理区分Fkey設定.
        With Me
            Select Case enmMode
                Case 処理Mode.新規
                    Me.BackColor = gcolB新規
                    .pnlKey.BackColor = gcolB新規
                    .pnlTAIL.BackColor = gcolB新規
                    .lbl処理区分.Text = gstr新規処理
                    .lbl処理区分.ForeColor = gcolF新規
                    .lbl処理区分.Text = gstr新規処理
                    ' *** 明細無しの表制御・日付変更追加・検索処理変更
                    Me.mrsMEISAI.EditType = EditType.ReadWrite

                Case 処理Mode.変更
                    Me.BackColor = gcolB変更
                    .pnlKey.BackColor = gcolB変更
                    .pnlTAIL.BackColor = gcolB変更
                    .lbl処理区分.Text = gstr新規処理
                    .lbl処理区分.ForeColor = gcolF変更
                    .lbl処理区分.Text = gstr変更処理
                    ' *** 修正済伝票編集可機能
                    Me.mrsMEISAI.EditType = EditType.ReadWrite

                Case 処理Mode.削除
                    Me.BackColor = gcolB削除
                    .pnlKey.BackColor = gcolB削除
                    .pnlTAIL.BackColor = gcolB削除
                    .lbl処理区分.Text = gstr新規処理
                    .lbl処理区分.ForeColor = gcolF削除
                    .lbl処理区分.Text = gstr削除処理
                    ' *** 明細部を参照のみに
                    Me.mrsMEISAI.EditType = EditType.ReadOnly

            End Select
        End With
    End Sub

    ' 処理区分によるファンクションキー設定
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)
        ' Both branches give the same result: only 中止 and 実行 stay on while a slip is being edited,
        ' so mode, search, staff and settings cannot be changed mid-edit.
        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = False
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False

            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(F終了) = False
                mblnFkeyUse(F中止) = True
                mblnFkeyUse(F新規) = False
                mblnFkeyUse(F変更) = False
                mblnFkeyUse(F削除) = False
                mblnFkeyUse(F印刷) = False
                mblnFkeyUse(F検索) = False
                mblnFkeyUse(F実行) = True
                mblnFkeyUse(F担当) = False
                mblnFkeyUse(F設定) = False

        End Select

        subFkey_Function()
    End Sub


    '-----------------------------------------------------------------------------
    '   各種チェック、マスター取得処理
    '-----------------------------------------------------------------------------
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        ' blnCheck False only checks that the code in header slot 8 exists. True also asks for the
        ' password when the staff record has a nonzero one.
        Dim blnFlg_Input As Boolean
        ' Negative, so that a choice in the reopened picker goes back through the sign-in branch
        ' of fnc検索ByMasterGet.
        Dim intF_Key As Integer = -14

        mblnERR_On = True
        ' With checks cancelled nothing is looked up: mblnERR_On stays True and the header is only
        ' redrawn.
        If mblnChk_Cancel = False Then
            ' コントロールの色を考慮して実行
            Dim strERR As String
            Dim lngCD As Long

            lngCD = CntHP.mcntHP_NAME(8)
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngCD
            blnFlg_Input = gobjTanto.fncTANTO_Check

            '  コードー存在判定　ＯＫ
            If blnFlg_Input = True Then

                If blnCheck = False Then
                    subTANTO_OK(lngCD)

                Else
                    ' A stored password of 0 means none is asked for.
                    If gobjTanto.mintPassWord = 0 Then
                        ' パスワード未入力と判断
                        subTANTO_OK(lngCD)
                    Else
                        ' The staff record's password is compared with what the shared password
                        ' dialog holds after it closes. A mismatch shows a warning and reopens the
                        ' staff picker.
                        gobjPassWord.ShowDialog()

                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngCD)
                        Else
                            strERR = "パスワードが違います。" & "担当者入力できません"
                            MessageBox.Show( _
                                strERR, _
                                "確認", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                            mblnERR_On = True
                            fnc検索ByMasterGet(intF_Key)
                        End If
                    End If
                End If

            Else
                ' ガイドメセージ表示　担当者マスターに登録なし
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
                ' An unknown code also reopens the picker, which can call back into this method
                ' with blnCheck True.
                fnc検索ByMasterGet(intF_Key)
            End If
        End If

        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Records a passed sign-in. Header slot 8 gets the code padded to five digits (7 becomes
    ''' 00007) and slot 9 the name. The globals that FormClosed writes back get the code and level.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    '-----------------------------------------------------------------------------
    ' 登録・変更・削除関連処理
    '-----------------------------------------------------------------------------
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean
        ' Validates, builds the data, then calls the gobjTNATZ method for the mode. Every early
        ' False leaves mblnDoubleAction True for the F12 handler to reset, and each path after
        ' WaitCursor puts the cursor back.
        Dim strMsg As String = ""
        Dim strMode As String = ""
        Dim blnFlg_Input As Boolean
        Dim dgmessage As DialogResult
        Dim intNo As Integer
        Dim udtKey As clsTNAT.ClsTNAT.Data_Key
        Dim intGyo As Integer

        mblnDoubleAction = True

        ' 明細行１行で終わっている筈は無し
        If mrsMEISAI.MaxMRows = 1 Then
            ' MaxMRows of 1 means only the empty entry row exists, so there is nothing to save.
            strMsg = "データが完全に入力されていません。" & " 処理を中止します。"
            MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            Return False
        End If

        ' --- ヘッダーキーのチェック
        If Not fncCheck_HeddaKeyValue() Then Return False

        ' In 新規, a count above zero for the screen key means the slip already exists.
        ' fncGetDenpCount also writes that key into gobjTNATZ.mudtKey.
        If enmMode = 処理Mode.新規 AndAlso 0 < fncGetDenpCount() Then
            strMsg = "既にこの伝票はあります。" & " 新規登録処理を中止します。"
            MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            Return False
        End If

        ' Asks for confirmation only when gblnIni実行chk is set. Without it, strMode stays empty and
        ' the running message shows no mode name.
        If gblnIni実行chk Then
            Select Case enmMode
                Case 処理Mode.新規
                    strMode = "　新規登録処理　"
                Case 処理Mode.変更
                    strMode = "　変更登録処理　"
                Case 処理Mode.削除
                    strMode = "　削除処理　"
            End Select

            strMsg = strMode & "を実行してもいよろしいですか？　"

            dgmessage = MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.YesNo, _
                MessageBoxIcon.Question)
            If dgmessage = System.Windows.Forms.DialogResult.No Then
                Return False
            End If
        End If


        Me.Cursor = Cursors.WaitCursor

        ' mstrメッセージ処理（実行中）
        CntFP.mcntFPstrMsg = strMode & " 実行中・・・"
        CntFP.cntsubFP_Disp(Fフリー)

        ' 棚卸データの作成
        If fncMake棚卸Data(genmMode) < 0 Then
            ' fncMake棚卸Data returns a negative value only when a set item's component cannot be
            ' built, and then nothing is written.
            strMsg = "実行時のデータチェックで失敗しました。" & " 処理を中止します。"
            MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(Fフリー)
            Me.Cursor = Cursors.Default

            Return False
        End If

        ' Counts for the writer. mintM_udt_Max is the number of filled rows: 3 lines plus the
        ' entry row give 3. mudtMB has an unused slot 0, so its length minus one is the component
        ' count.
        With gobjTNATZ
            .mintTNMTNO = gintIni端末            '!! 変更登録機能(F7)で無くなりました
            .mlngTANTO = fncCheck_CLng(txtTanto.Text) '!! 変更登録機能(F7)で違います
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID

            .mintM_udt_Max = mrsMEISAI.MaxMRows - 1
            .mintMB_udt_Max = .mudtMB.Length - 1
            .mintM_Raed_Max = gintReadMax
        End With


        ' 棚卸データの登録処理
        Select Case enmMode
            Case 処理Mode.新規
                blnFlg_Input = gobjTNATZ.FncTNATZ_Insert_Syori

                strMsg = "伝票番号 :   " & txtDenp.Text + " を新規登録しました。"

            ' When header edits are allowed and the key now differs from mudtReadKey, the slip is
            ' moved. First the new key must be free and every line's product and department must
            ' check out; then the old slip is deleted and the lines inserted under the new key.
            ' Otherwise the slip is updated in place.
            Case 処理Mode.変更
                ' ヘッダーキー情報が変わっているなら・・・
                If gblnUpdateHedda = True AndAlso ChangeKeyValue() Then
                    ' ヘッダーキー情報が変わっているなら、既に見つかっている筈は無し
                    If fncGetDenpCount() > 0 Then
                        strMsg = "主要項目(画面上部の内容）が変更されていますが、既にこの伝票は在ります。" & vbNewLine & "               " & _
                                "          処理を中止します。"
                        MessageBox.Show( _
                            strMsg, _
                            "確認", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
                        CntFP.mcntFPstrMsg = ""
                        CntFP.cntsubFP_Disp(Fフリー)
                        Me.Cursor = Cursors.Default

                        Return False
                    End If
                    ' 変更されている場合、登録しているデータは全て取り消す
                    intGyo = Check_JanBumon()
                    ' The new key from fncMake棚卸Data is kept here, because mudtKey is pointed at
                    ' the old key for the delete and has to be restored before the insert.
                    udtKey = gobjTNATZ.mudtKey
                    ' Check_JanBumon returns the first failing line, 1-based as in the row
                    ' captions, or 0.
                    If intGyo > 0 Then
                        blnFlg_Input = False
                        strMsg = intGyo.ToString & " 行目の 商品コード 又は 部門コードが" & _
                                 " マスターに在りません。"
                        MessageBox.Show(strMsg, _
                                        "確認", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)

                    Else
                        ' A new sequence number is taken before the delete and passed to the
                        ' insert.
                        gobjCommDB.pfcGetTnatzSEQ_999()
                        intNo = gobjCommDB.mintTnatzSEQ_999
                        gobjTNATZ.mudtKey = mudtReadKey '検索時の棚卸キー情報を一時設定
                        gobjTNATZ.mintM_udt_Max = gintReadMax
                        ' The delete uses the line count read at load (gintReadMax), the insert
                        ' uses the current grid count. The insert runs only if the delete
                        ' succeeded.
                        blnFlg_Input = gobjTNATZ.FncTNATZ_Delete_Syori(False)
                        ' 同一でない場合、(登録しているデータは全て取り消し→）挿入
                        If blnFlg_Input = True Then
                            gobjTNATZ.mudtKey = udtKey
                            gobjTNATZ.mintM_udt_Max = mrsMEISAI.MaxMRows - 1
                            blnFlg_Input = gobjTNATZ.FncTNATZ_Insert_Syori(intNo)
                        End If
                    End If

                Else
                    blnFlg_Input = gobjTNATZ.FncTNATZ_Update_Syori
                End If

                strMsg = "伝票番号 :   " + txtDenp.Text + " を変更登録しました。"

            Case 処理Mode.削除
                blnFlg_Input = gobjTNATZ.FncTNATZ_Delete_Syori

                strMsg = "伝票番号 :   " + txtDenp.Text + " を削除しました。"

        End Select

        ' mstrメッセージ処理（実行終了）
        If blnFlg_Input Then
            CntFP.mcntFPstrMsg = strMsg
            CntFP.cntsubFP_Disp(Fフリー)
        Else
            strMsg = "伝票番号 :   " + txtDenp.Text + " の登録(削除)に失敗しました。"

            MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)

            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(Fフリー)
        End If

        Me.Cursor = Cursors.Default

        Return blnFlg_Input
    End Function

    ' 項目１行をstrに変換する処理
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        ' Writes the nine fields that sub各項目定義変換処理 reads, comma separated, with numbers zero
        ' padded. Level 1, init 0, index 3, tab stop 1 and focus 0 become
        ' 0001,0000,0003,0001,00000. strNewSet is right-aligned in eight characters and trimmed
        ' again on read. The memos are written as they are, so a comma in them would be read as a
        ' field break.
        Dim str As String

        str = udt項目Data.strName
        str += "," & Format(udt項目Data.intLevel, "0000")
        str += "," & Format(udt項目Data.intInit, "0000")
        str += "," & Format(udt項目Data.intIndex, "0000")
        str += "," & Format(udt項目Data.intTabStop, "0000")
        str += "," & Format(udt項目Data.intFocus, "00000")
        str += "," & udt項目Data.strNewSet.PadLeft(8)
        str += "," & udt項目Data.strMemo1   ' 改行していると画面上だけでなく、edit画面で問題
        str += "," & udt項目Data.strMemo2

        fncMake1Line = str
    End Function

    ' 画面上の項目___________________________________________
    '-----------------------------------------------------------------------------
    ' 初期化関連処理　マスター取得処理
    '-----------------------------------------------------------------------------
    ' ヘッダーパネルの初期設定処理
    '2012.07.09 XML化条件指定にタイトル追加
    Private Sub subInit_HeadPanel()

        ' Head panel slots: 0 holds the XML title, 1 the name, 2 the version, and 3 to 8 label and
        ' value pairs for store, terminal and staff. Slot 9 later gets the staff name from
        ' subTANTO_OK.
        Dim hp As cntHaedPanel.cntHeadPanel = Me.CntHP

        '入力データ関連の初期設定_____________

        hp.mcntHP_Init()
        hp.mcntHP_NAME(0) = mXml画面定義.XmlTitle

        hp.mcntHP_NAME(1) = gstrName
        hp.mcntHP_NAME(2) = gstrVER

        hp.mcntHP_NAME(3) = "店舗番号:"
        hp.mcntHP_NAME(4) = gintIni店舗.ToString
        hp.mcntHP_NAME(5) = "端末番号:"
        hp.mcntHP_NAME(6) = gintIni端末.ToString

        hp.mcntHP_NAME(7) = "担当者:"
        hp.mcntHP_NAME(8) = glngIni担当者.ToString

        ' 画面表示設定_________________

        With Me
            .MaximizeBox = False             'ウィンドウ最大化ボタン　非表示
            .MinimizeBox = False             'ウィンドウ最小化ボタン　非表示
            .ControlBox = False              'ウィンドウコントロールボックス　非表示
            .StartPosition = FormStartPosition.CenterScreen   '        'フォームの起動位置
            .KeyPreview = True               'ファンクションキー動作
            ' The caption is "YA0703" plus the title with every space removed (a count of -1 means
            ' all occurrences).
            .Text = "YA0703" & Replace(.CntHP.mcntHP_NAME(0), " ", "", 1, -1, CompareMethod.Binary)
            .FormBorderStyle = FormBorderStyle.Fixed3D
            .lbl処理区分.BorderStyle = BorderStyle.None

        End With

        '並び順の設定__キーコントロールへＩＮＤＥＸの割振り

        With Me
            ' Each Tag holds the field's KeyCtrl index, so KeyControl_GotFocus can find the
            ' guidance text in gudt項目Data.
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtTanto.Tag = KeyCtrl.担当者
            .txtTana.Tag = KeyCtrl.棚番号
            .txtTanmatu.Tag = KeyCtrl.端末番号
            .txtSDate.Tag = KeyCtrl.棚卸日付
            .txtSTime.Tag = KeyCtrl.棚卸時間
            .txtDenp.Tag = KeyCtrl.伝票番号

            ' mctrlKey lets the check, reset and focus loops address the same fields by index.
            mctrlKey(KeyCtrl.店舗) = .txtTenpo
            mctrlKey(KeyCtrl.担当者) = .txtTanto
            mctrlKey(KeyCtrl.棚番号) = .txtTana
            mctrlKey(KeyCtrl.端末番号) = .txtTanmatu
            mctrlKey(KeyCtrl.棚卸日付) = .txtSDate
            mctrlKey(KeyCtrl.棚卸時間) = .txtSTime
            mctrlKey(KeyCtrl.伝票番号) = .txtDenp
        End With

    End Sub


    ' ファンクション・パネルの初期処理
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)

        ' Sets label, caption, colours and start state for each used panel slot, then copies slots
        ' 1 to 24 into blnFkeyUse. At start only slot 0, 終了, 担当 and 設定 are enabled.
        Dim fp As cntFkeyPanel.cntFkeyPanel = Me.CntFP

        '入力データ関連の初期設定_____________

        fp.mcntFP_Init()

        With fp

            ' ファンクション・ボタンのテキストとバックカラー、
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(F終了) = True
            .mcntFPstrL_NAME(F終了) = "F1"   ' LabelName文章変更可
            .mcntFPstrB_NAME(F終了) = "終了"  ' 文章の変更可
            .mcntFPcolBColor(F終了) = Color.LightCoral   ' Buttonの色をStandardのbackcolorに設定
            .mcntFPcolFColor(F終了) = Color.Black   '色変更可

            .mcntFPintF_FUNC(F中止) = False
            .mcntFPstrL_NAME(F中止) = "F3"   ' LabelName文章変更可
            .mcntFPstrB_NAME(F中止) = "中止"   ' 文章の変更可
            .mcntFPcolBColor(F中止) = Color.LightPink
            .mcntFPcolFColor(F中止) = Color.Red   '色変更可

            .mcntFPintF_FUNC(Fフリー) = False
            .mcntFPstrL_NAME(Fフリー) = "F5"
            .mcntFPstrB_NAME(Fフリー) = ""
            .mcntFPcolBColor(Fフリー) = gcolBフリー
            .mcntFPcolFColor(Fフリー) = gcolFフリー

            .mcntFPintF_FUNC(F新規) = False
            .mcntFPstrL_NAME(F新規) = "F6"
            .mcntFPstrB_NAME(F新規) = "新規"
            .mcntFPcolBColor(F新規) = gcolB新規
            .mcntFPcolFColor(F新規) = gcolF新規

            .mcntFPintF_FUNC(F変更) = False
            .mcntFPstrL_NAME(F変更) = "F7"
            .mcntFPstrB_NAME(F変更) = "変更"
            .mcntFPcolBColor(F変更) = gcolB変更
            .mcntFPcolFColor(F変更) = gcolF変更

            .mcntFPintF_FUNC(F削除) = False
            .mcntFPstrL_NAME(F削除) = "F8"
            .mcntFPstrB_NAME(F削除) = "削除"
            .mcntFPcolBColor(F削除) = gcolB削除
            .mcntFPcolFColor(F削除) = gcolF削除

            .mcntFPintF_FUNC(F印刷) = False
            .mcntFPstrL_NAME(F印刷) = "F9"
            .mcntFPstrB_NAME(F印刷) = "印刷"
            .mcntFPcolBColor(F印刷) = gcolB印字
            .mcntFPcolFColor(F印刷) = gcolF印字

            .mcntFPintF_FUNC(F検索) = False
            .mcntFPstrL_NAME(F検索) = "F11"
            .mcntFPstrB_NAME(F検索) = "検索"
            .mcntFPcolBColor(F検索) = Color.LightGray
            .mcntFPcolFColor(F検索) = Color.Black

            .mcntFPintF_FUNC(F実行) = False
            .mcntFPstrL_NAME(F実行) = "F12"
            .mcntFPstrB_NAME(F実行) = "実行"
            .mcntFPcolBColor(F実行) = Color.WhiteSmoke
            .mcntFPcolFColor(F実行) = Color.DarkGreen

            .mcntFPintF_FUNC(F担当) = True
            .mcntFPstrL_NAME(F担当) = "F1 "
            .mcntFPstrB_NAME(F担当) = "担当者"
            .mcntFPcolBColor(F担当) = Color.LightGray
            .mcntFPcolFColor(F担当) = Color.Black

            .mcntFPintF_FUNC(F設定) = True
            .mcntFPstrL_NAME(F設定) = "F5 "
            .mcntFPstrB_NAME(F設定) = "設定"
            .mcntFPcolBColor(F設定) = Color.LightGray
            .mcntFPcolFColor(F設定) = Color.Black

        End With

        '実際のファンクションキーの設定に使用
        For i As Integer = F終了 To 24
            blnFkeyUse(i) = fp.mcntFPintF_FUNC(i)
        Next
    End Sub


    ' データーグリッドビュー関連の初期設定処理
    Private Sub subSet_MrsPropaty()

        ' MultiRowSheet固有のSyle
        With mrsMEISAI
            ' 交互色変え
            .AlternateMRowColor = True   ' 任意の行の背景色を変える
            .MRowColorPattern = New System.Drawing.Color() _
            {Color.White, Color.FromArgb(192, 255, 255)}


            ' Enter ends editing and moves on to the next item.
            .Shortcuts.Add(Keys.Enter, New MKeyAction() { _
                                        MKeyAction.ExitEditEnterItem})

            ' アクティブセルよりも左側でF4キーをコードで押下
            .Shortcuts.Add(Keys.F4, New Integer() {-1})
            .KeepHighlighted = False
            .ColumnHeaders.AllowResize = DirectionMode.Disable  '列の幅を変更不可
            .EditType = EditType.ReadWrite
            .HighlightEditText = True
            .ExitOnArrows = True
            ' Users cannot add rows. fncCheckSet_MrsValue and subAdd_MrsGrid add them in code,
            ' which keeps rows and gudtMeisai in step.
            .AllowUserToAddMRows = False          ' 行の追加抑制（２行別は次行へ）

            ' With gintIni下代表示 = 0, column 6 is collapsed to zero width and columns 2 and 5 take
            ' fixed widths of 160 and 144.
            If gintIni下代表示 = 0 Then
                Me.mrsMEISAI.SetColumnWidth(6, 0)
                Me.mrsMEISAI.SetColumnWidth(2, 160)
                Me.mrsMEISAI.SetColumnWidth(5, 144)
            End If

        End With

    End Sub

    ' 運用及び環境【XML】 の読込処理
    Private Sub subXml_画面定義_Read()
        ' The path is built from gstrAPL_PATH. Both later steps run inside the Try, so a short or
        ' non-numeric item line also ends the program.
        Dim strMyFILE_NAME As String = gstrAPL_PATH & C_FILE_MyXML

        '設定ファイルより必要な項目を読み込む
        'ファイルのオープン
        Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
        ' Any error while opening, deserializing or converting the items shows a message and ends the
        ' program.
        Dim strmXML As System.IO.StreamReader = Nothing
        Try
            strmXML = New System.IO.StreamReader(strMyFILE_NAME, System.Text.Encoding.Default)

            'デシリアライズする
            mXml画面定義 = CType(objSerializer.Deserialize(strmXML), XmlData)
            'ファイルを閉じる
            strmXML.Close()

            ' 項目データへの格納
            Call subXml_to_項目Data()
            ' 各項目の表示属性、項目属性、初期値等の設定
            Call sub画面項目セット処理()

        Catch ex As Exception
            'MessageBox表示
            If strmXML IsNot Nothing Then strmXML.Close()
            Dim strMsg As String = "運用設定情報の取得エラー" + vbNewLine + "プログラムを終了します"
            MessageBox.Show( _
                strMsg, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            End     ' プログラムを終了
        End Try

    End Sub

    ' XMLデータを項目格納テーブルへの変換
    Private Sub subXml_to_項目Data()
        '共通関連
        gudt項目Data(0).strName = mXml画面定義.XmlTitle
        ' Slots 0 and 1 only carry the title and the printer; the key items go to their own
        ' KeyCtrl slots.
        gudt項目Data(1).strName = mXml画面定義.XmlMyPrinter
        Dim strArr() As String

        ' Each item string is split on every comma and must give at least nine parts for
        ' sub各項目定義変換処理.
        strArr = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.店舗)

        strArr = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.担当者)

        strArr = Split(mXml画面定義.Xml棚番号, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.棚番号)

        strArr = Split(mXml画面定義.Xml端末番号, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.端末番号)

        strArr = Split(mXml画面定義.Xml棚卸日付, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.棚卸日付)

        strArr = Split(mXml画面定義.Xml棚卸時間, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.棚卸時間)

        strArr = Split(mXml画面定義.Xml伝票番号, ",")
        Call sub各項目定義変換処理(strArr, KeyCtrl.伝票番号)

    End Sub

    ' 各項目定義変換処理
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' The numeric fields take the text by implicit conversion: "0003" becomes 3, and a
        ' non-number throws. Trimming strNewSet undoes the PadLeft(8) from fncMake1Line.
        gudt項目Data(intI).strName = strData(0)
        gudt項目Data(intI).intLevel = strData(1)
        gudt項目Data(intI).intInit = strData(2)
        gudt項目Data(intI).intIndex = strData(3)
        gudt項目Data(intI).intTabStop = strData(4)
        gudt項目Data(intI).intFocus = strData(5)
        gudt項目Data(intI).strNewSet = strData(6).Trim
        gudt項目Data(intI).strMemo1 = strData(7).Trim.TrimEnd
        gudt項目Data(intI).strMemo2 = strData(8).TrimEnd

    End Sub

    ' 各項目の表示属性、項目属性、初期値等の設定
    Private Sub sub画面項目セット処理()
        ' Label項目の設定
        With Me
            ' 表示する項目か無条件設定手法を選択
            subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            ' Only store and staff have a name label, passed as lblコメント, so the label shows and
            ' hides together with its field.
            subSet画面項目属性(KeyCtrl.担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            subSet画面項目属性(KeyCtrl.棚番号, .lblTana, .txtTana)
            subSet画面項目属性(KeyCtrl.端末番号, .lblTanmatu, .txtTanmatu)
            subSet画面項目属性(KeyCtrl.棚卸日付, .lblSDate, .txtSDate)
            subSet画面項目属性(KeyCtrl.棚卸時間, .lblSTime, .txtSTime)
            subSet画面項目属性(KeyCtrl.伝票番号, .lblDenp, .txtDenp)
        End With
    End Sub

    '------------------------------------------------------------------------
    ' 各項目の表示属性、項目属性、初期値等の設定
    Private Sub subSet画面項目属性(ByVal intI As Integer, _
                                   ByVal lbl項目名 As Label, _
                                   ByVal NnsTxt As Control, _
                                   Optional ByVal lblコメント As Label = Nothing)

        ' Everything starts hidden. intLevel above 0 shows the label and box, sets the caption,
        ' takes TabIndex from intIndex, and sets TabStop when intTabStop is nonzero. With intLevel
        ' 0 the field stays hidden whatever its other settings.
        With Me
            If lbl項目名 IsNot Nothing Then lbl項目名.Visible = False
            NnsTxt.Visible = False
            If lblコメント IsNot Nothing Then lblコメント.Visible = False
        End With

        '***************************************
        '項目の表示属性設定
        '***************************************
        If gudt項目Data(intI).intLevel > 0 Then
            ' 項目非表示ならば表示属性なし 
            With Me
                If lbl項目名 IsNot Nothing Then lbl項目名.Visible = True
                NnsTxt.Visible = True
            End With

            '***************************************
            '表示属性が表示の場合の設定
            '***************************************
            With Me
                ' Label項目の設定

                '' 項目名称
                If lbl項目名 IsNot Nothing Then lbl項目名.Text = Trim(gudt項目Data(intI).strName)

                ' テキスト項目設定
                NnsTxt.TabIndex = gudt項目Data(intI).intIndex
                NnsTxt.TabStop = (gudt項目Data(intI).intTabStop <> 0)
                If lblコメント IsNot Nothing Then lblコメント.Visible = True
            End With
        End If
    End Sub

    Private Sub txtDenp_KeyDown(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyEventArgs) _
                                Handles txtDenp.KeyDown
        Dim strERR As String

        strERR = ""

        ' Enterで明細へ
        If e.KeyCode = Keys.Enter Then
            ' In 新規, Enter prepares a new slip. In 変更 or 削除 it loads the slip for the screen key,
            ' but only while the grid is still empty.
            Select Case genmMode
                Case 処理Mode.新規
                    ' 伝票番号が未入力なら採番
                    If txtDenp.Text = "" Then
                        ' A blank number is filled with the next sequence value from gobjCommDB.
                        gobjCommDB.pfcGetTnatzSEQ_999()
                        txtDenp.Text = gobjCommDB.mintTnatzSEQ_999.ToString
                        txtDenp.Refresh()
                    End If

                    ' --- ヘッダーキーのチェック
                    If Not fncCheck_HeddaKeyValue() Then Exit Sub

                    ' The screen key must not exist yet. fncGetDenpCount also copies it into
                    ' gobjTNATZ.mudtKey.
                    If 0 < fncGetDenpCount() Then
                        strERR = "既にこの伝票はあります。" & " 処理を中止します。"
                        MessageBox.Show( _
                            strERR, _
                            "確認", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    With Me
                        ' The store is locked once a slip is started; fncCell_JAN looks up every
                        ' line with this store.
                        .txtTenpo.Enabled = False
                        .cboTenpo.Enabled = False
                    End With
                    ' 明細に行　有
                    If mrsMEISAI.MaxMRows = 0 Then
                        ' Adds the first empty entry row, marked "*". Later checks treat it as the
                        ' row not yet filled.
                        mrsMEISAI.MaxMRows = 1
                        mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"
                    End If

                    ' 処理区分によるファンクションキー設定
                    Call sub処理区分Fkey設定(genmMode)
                    ' Puts the cursor into the grid, editing in the first column.
                    mrsMEISAI.Focus()
                    mrsMEISAI.KeyAction(MKeyAction.EnterCell)
                    mrsMEISAI.KeyAction(MKeyAction.BeginInCol)

                Case 処理Mode.変更, 処理Mode.削除
                    ' A grid that already has rows is only focused, so Enter on the slip number
                    ' does not reload over edits.
                    If mrsMEISAI.MaxMRows = 0 Then
                        If fncGet_1伝票() Then
                            sub表示_1伝票()
                        End If
                    Else
                        mrsMEISAI.Focus()
                    End If

            End Select

        End If

    End Sub

    Private Sub txtTenpo_Validated(sender As Object, e As EventArgs) Handles txtTenpo.Validated
        ' Keeps the name label in line with the typed store code after the field is left.
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()
    End Sub

    Private Sub txtTanto_Validated(sender As Object, e As EventArgs) Handles txtTanto.Validated
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub

    Private Function fncGetNM(ByVal bln未登録_許可 As Boolean, _
                              ByVal sender As Object, _
                              ByRef strNM As String, _
                              ByVal dtb As DataTable) As Integer
        ' Looks up the NnsTextBox text in dtb. Returns 1 when found (strNM set, error flag
        ' cleared) and -1 when the table gives "未登録". Returns 0 when checks are cancelled, the box
        ' already holds an error, or it is empty. bln未登録_許可 lets an unregistered code pass without
        ' keeping focus.
        Dim ctrl As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        Dim obj As Object
        Dim strWork As String = ""
        fncGetNM = 0
        mblnERR_On = True
        If Not (mblnChk_Cancel Or ctrl.NnsErrValue) Then

            If ctrl.Text = "" Then
                ctrl.Focus()
                mblnERR_On = True
            Else
                obj = (ctrl.Text)
                strWork = fncGetNM_MyTable(dtb, obj)

                If strWork <> "未登録" Then
                    ctrl.Text = obj.ToString
                    mblnERR_On = False
                    strNM = strWork
                    fncGetNM = 1
                Else
                    fncGetNM = -1
                    If bln未登録_許可 Then
                        mblnERR_On = False
                    Else
                        ctrl.SelectAll()
                        ctrl.Focus()
                        mblnERR_On = True
                    End If
                End If
            End If
        End If
        mblnChk_Cancel = False
    End Function

    ' ヘッダーキーのチェック
    Private Function fncCheck_HeddaKeyValue() As Boolean
        ' Three stages, each stopping at the first problem: empty fields in KeyCtrl order, then
        ' store and staff must be registered, then the slip number must be nonzero. Store 12 with
        ' staff blank reports the staff message and focuses txtTanto.
        Dim strErr As String = ""
        Dim intNo As Integer

        For intNo = KeyCtrl.店舗 To KeyCtrl.伝票番号
            If mctrlKey(intNo).Text = "" Then
                Select Case intNo
                    Case KeyCtrl.店舗
                        strErr = "棚卸店舗番号の入力がありません"
                    Case KeyCtrl.担当者
                        strErr = "担当者番号の入力がありません"
                    Case KeyCtrl.棚番号
                        strErr = "棚番号の入力がありません"
                    Case KeyCtrl.端末番号
                        strErr = "端末番号の入力がありません"
                    Case KeyCtrl.棚卸日付
                        strErr = "棚卸日付の入力がありません"
                    Case KeyCtrl.棚卸時間
                        strErr = "棚卸時間の入力がありません"
                    Case KeyCtrl.伝票番号
                        strErr = "伝票番号の入力がありません"
                End Select
                ' Only the first empty field is reported, and intNo still points at it for the
                ' focus below.
                Exit For

            End If
        Next
        If strErr <> "" Then
            MessageBox.Show( _
                strErr, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)

            mctrlKey(intNo).Focus()
            Return False
        End If

        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) Then
            strErr = "棚卸店舗番号の登録がありません"
            intNo = KeyCtrl.店舗
        End If

        ' Staff is checked only when the store passed.
        If strErr = "" AndAlso "未登録" = fncGetNM_MyTable(gdtbTANTO, CInt(txtTanto.Text)) Then
            strErr = "担当者番号の登録がありません"
            intNo = KeyCtrl.担当者
        End If

        If strErr <> "" Then
            MessageBox.Show( _
                strErr, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)

            mctrlKey(intNo).Focus()
            Return False
        End If

        ' A slip number of 0 fails without a message.
        If CInt(mctrlKey(KeyCtrl.伝票番号).Text.Trim) = 0 Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills the key fields: all of them at start-up, otherwise only those with a positive intInit.
    ''' The store comes from the fixed store when one is set and staff from the signed-in code. The
    ''' date is today when strNewSet is a nonzero number, and the other fields take strNewSet.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        ' キーコントロールの初期値設定

        For i As Integer = KeyCtrl.店舗 To KeyCtrl.伝票番号

            If gudt項目Data(i).intInit > 0 Or bln初期化 Then
                ' Keeps the text changes from starting any validation.
                mblnChk_Cancel = True

                Select Case i
                    Case KeyCtrl.店舗
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(i).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(i).Text = ""
                            lblTenpoNM.Text = ""
                        End If
                    Case KeyCtrl.担当者
                        mctrlKey(i).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
                    Case KeyCtrl.棚卸日付
                        If fncCheck_CInt(gudt項目Data(i).strNewSet) = 0 Then
                            mctrlKey(i).Text = ""
                        Else
                            mctrlKey(i).Text = Format(Today(), "yyyy/MM/dd")
                        End If
                    Case Else
                        mctrlKey(i).Text = gudt項目Data(i).strNewSet

                End Select
            End If
        Next

        mblnChk_Cancel = False
    End Sub

    Private Sub subSetFocus_KeyControl()
        ' Focus goes to the first key field with intFocus above 0, or else to the shelf number
        ' field. Checks are suppressed while focus moves.
        mblnChk_Cancel = True

        For i As Integer = KeyCtrl.店舗 To KeyCtrl.伝票番号

            If gudt項目Data(i).intFocus > 0 Then
                mctrlKey(i).Focus()
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next

        mctrlKey(KeyCtrl.棚番号).Focus()
        mblnChk_Cancel = False
    End Sub

    Private Sub KeyControl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.GotFocus, _
                                                                                                    txtTanto.GotFocus, _
                                                                                                    txtTana.GotFocus, _
                                                                                                    txtTanmatu.GotFocus, _
                                                                                                    txtSDate.GotFocus, _
                                                                                                    txtSTime.GotFocus, _
                                                                                                    txtDenp.GotFocus
        ' フォーカス関連

        If gblnFlgGuidMsg残す Then
            ' Cleared on first use, so only the first focus change after a save keeps the result
            ' message.
            gblnFlgGuidMsg残す = False
            ' 初回だけガイドメセージを残す
            Exit Sub
        End If

        ' Tag holds the KeyCtrl index set in subInit_HeadPanel, so that item's strMemo1 is the
        ' guidance text.
        Dim intI As Integer = CType(sender, Control).Tag

        ' ガイドメッセージの設定
        CntFP.mcntFPstrMsg = gudt項目Data(intI).strMemo1
        CntFP.cntsubFP_Disp(Fフリー)

    End Sub

    Private Sub txtTenpo_KeyDown(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles txtTenpo.KeyDown
        Dim lngCD As Long
        Dim intMaster As Integer

        If e.KeyCode = Keys.Home Then
            ' Master 3 opens the store picker with one range condition, 0 to 999. On a choice the
            ' picker branch moves focus to the next control and returns the code. It returns -1
            ' when nothing is chosen, and the label is then refreshed from the typed code.
            intMaster = 3
            lngCD = fnc検索ByMasterGet(intMaster, lblTenpoNM)
            If lngCD > -1 Then
                txtTenpo.Text = lngCD.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If
        lblTenpoNM.Refresh()
    End Sub

    Private Sub txtTenpo_DoubleClick(sender As Object, e As EventArgs) _
                                    Handles txtTenpo.DoubleClick, lblTenpoCD.Click
        Dim lngCD As Long
        Dim intMaster As Integer = 3

        ' Skipped while the store is locked by a fixed store or by a started slip.
        If txtTenpo.Enabled = False Then Exit Sub

        lngCD = fnc検索ByMasterGet(intMaster, lblTenpoNM)
        If lngCD > -1 Then
            txtTenpo.Text = lngCD.ToString
            txtTanto.Focus()
        Else
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            txtTenpo.Focus()
        End If
        lblTenpoNM.Refresh()
    End Sub

    Private Sub txtTanto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTanto.KeyDown
        Dim lngCD As Long
        Dim intMaster As Integer

        If e.KeyCode = Keys.Home Then
            ' Positive 14 opens the same list as F担当 but only fills the field; -14 would also sign
            ' the person in with the password check.
            intMaster = 14
            lngCD = fnc検索ByMasterGet(intMaster, lblTantoNM)
            If lngCD > -1 Then
                txtTanto.Text = lngCD.ToString
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            End If
            lblTantoNM.Refresh()
        End If
    End Sub

    Private Sub txtTanto_DoubleClick(sender As Object, e As EventArgs) _
                                    Handles txtTanto.DoubleClick, lblTantoCD.Click
        Dim lngCD As Long
        Dim intMaster As Integer = 14
        If txtTanto.Enabled = False Then Exit Sub

        lngCD = fnc検索ByMasterGet(intMaster, lblTantoNM)
        If lngCD > -1 Then
            txtTanto.Text = lngCD.ToString
            txtTana.Focus()
        Else
            lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            txtTanto.Focus()
        End If
        lblTantoNM.Refresh()
    End Sub


    'MasterデータをTableとして展開していれば下記は不要なため
    Private Sub cboTenpo_DropDown(sender As Object, e As EventArgs) Handles cboTenpo.DropDown
        With cboTenpo
            ' Widened by the name label's width while the list is open and narrowed again on
            ' close.
            .Width += lblTenpoNM.Width
        End With
    End Sub
    Private Sub cboTenpo_DropDownClosed(sender As Object, e As EventArgs) Handles cboTenpo.DropDownClosed
        With cboTenpo
            .Width -= lblTenpoNM.Width
        End With
        txtTanto.Focus()
    End Sub

    Private Sub cboTenpo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' Relies on the combo items being in the same order as the gdtbTENPO rows. The code goes
        ' to the box and the name to the label.
        txtTenpo.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("CD").ToString
        lblTenpoNM.Text = gdtbTENPO.Rows(cboTenpo.SelectedIndex)("NM").ToString
        txtTanto.Focus()
    End Sub

    Private Sub cboTanto_DropDown(sender As Object, e As EventArgs) Handles cboTanto.DropDown
        With cboTanto
            .Width += lblTantoNM.Width
        End With
    End Sub
    Private Sub cboTanto_DropDownClosed(sender As Object, e As EventArgs) Handles cboTanto.DropDownClosed
        With cboTanto
            .Width -= lblTantoNM.Width
        End With
        txtTana.Focus()
    End Sub
    Private Sub cboTanto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboTanto.SelectionChangeCommitted
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("CD").ToString
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("NM").ToString
        txtTana.Focus()
    End Sub

    Private Sub txtSDate_DoubleClick(sender As Object, e As EventArgs) Handles txtSDate.DoubleClick
        ' subShowCalendar handles the field; focus moves to the time only when mblnOutFlag is set.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then txtSTime.Focus()
    End Sub


    Private Sub lblSDate_Click(sender As Object, e As EventArgs) Handles lblSDate.Click
        subShowCalendar(txtSDate)
        If mFrmMCalender.mblnOutFlag Then txtSTime.Focus()
    End Sub

    Private Sub txtSDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown

        If e.KeyCode = Keys.Home Then
            subShowCalendar(sender)
            If mFrmMCalender.mblnOutFlag Then txtSTime.Focus()
        End If

    End Sub


    ' セル部分
    Private Sub mrsMEISAI_CellNotify(sender As Object, e As MCellNotifyEventArgs) Handles mrsMEISAI.CellNotify
        Dim i As Integer = mrsMEISAI.ActiveMRowIndex

        ' A check change flips chkDelete between 0 and 1 and mirrors it in gudtMeisai(row +
        ' 1).intchkDelete. Rows with 1 are left out of the quantity total and of set expansion in
        ' fncMake棚卸Data, and Check_JanBumon skips them.
        Select Case e.Name
            Case CellNotifyEvents.ButtonClick
                ' レジ点検項目
            Case CellNotifyEvents.CheckChanged
                ' 取消チェックの切り替え
                If CInt(mrsMEISAI(i, "chkDelete").Value) = 0 Then
                    mrsMEISAI(i, "chkDelete").Value = 1
                    gudtMeisai(i + 1).intchkDelete = 1

                Else
                    mrsMEISAI(i, "chkDelete").Value = 0
                    gudtMeisai(i + 1).intchkDelete = 0
                End If

                Call subTotal_Mrs()

        End Select
    End Sub

    '-----------------------------------------------------------------------------
    'セルタイプ
    '-----------------------------------------------------------------------------
    Private Sub mrsMEISAI_EnterEdit(ByVal sender As Object, _
                                    ByVal e As MEnterEditEventArgs) Handles mrsMEISAI.EnterEdit
        ' Shows guidance for the cell being edited in the free slot. Cells not listed keep the
        ' previous text.
        Dim intMRow As Integer = mrsMEISAI.ActiveMRowIndex
        Dim strKey As String = mrsMEISAI.ActiveCellKey

        Select Case strKey


            Case "JAN"
                CntFP.mcntFPstrMsg = "商品コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で商品検索"

            Case "KOSU"
                CntFP.mcntFPstrMsg = "数量を入力してください"

            Case "DKIN"
                CntFP.mcntFPstrMsg = "下代を確認、入力してください"

            Case "UKIN"
                CntFP.mcntFPstrMsg = "上代を確認、入力してください"

            Case "ZAIKO"
                CntFP.mcntFPstrMsg = "在庫数を確認、入力してください"

            Case "chkDelete"
                If genmMode = 処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"
                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If

        End Select

        CntFP.cntsubFP_Disp(Fフリー)
    End Sub

    ' キーダウン時動作
    Private Sub mrsMEISAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mrsMEISAI.KeyDown
        Dim intMRow As Integer

        intMRow = mrsMEISAI.ActiveMRowIndex

        ' A negative index means there is no active row.
        If intMRow < 0 Then
            Exit Sub
        End If

        '-----------------------------------------------
        ' KeyCode = 役割 による処理の切り分け
        '-----------------------------------------------
        Select Case e.KeyCode
            Case Keys.End

            Case Keys.Home
                Select Case mrsMEISAI.ActiveCellKey
                    Case "JAN"
                        ' Home on a JAN cell opens the product picker for the company and store;
                        ' gintSyohnTenpoLock = 1 sends store 0 instead. Multi-select is allowed
                        ' only on the last row, the entry row, because subAdd_MrsGrid appends from
                        ' there.
                        With gFrmSyohn_Select
                            .mintInKaisya = gintIni会社
                            .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
                            If gintSyohnTenpoLock = 1 Then
                                .mintInTenpo = 0
                            End If
                            .mblnInColorNameType = gblnColorNameType
                            .mblnInSizeNameType = gblnSizeNameType
                            .mbln初期表示 = False
                            If gblnMultiSelect And mrsMEISAI.ActiveMRowIndex = mrsMEISAI.MaxMRows - 1 Then
                                .mblnMultiSelect = True
                            Else
                                .mblnMultiSelect = False
                            End If
                            .ShowDialog()
                            ' Me も再表示
                            Me.Refresh()

                            ' Several codes are appended as new rows. A single code goes into the
                            ' cell and is checked when the cell is left. Handled keeps the grid
                            ' from acting on Home itself.
                            If .mblnOutFlag = True Then
                                If .mblnMultiSelect Then
                                    subAdd_MrsGrid(.mlstOutCD)
                                    e.Handled = True
                                Else
                                    mrsMEISAI.ActiveCell.Text = .mlngOutCD.ToString
                                    e.Handled = True
                                End If
                            End If
                        End With

                End Select

        End Select
    End Sub

    Private Sub mrsMEISAI_DoubleClick(sender As Object, e As EventArgs) Handles mrsMEISAI.DoubleClick

        ' Same picker as Home, opened by a double-click on a JAN cell.
        If mrsMEISAI.MaxMRows > 0 AndAlso mrsMEISAI.ActiveCellKey = "JAN" Then
            With gFrmSyohn_Select
                .mintInKaisya = gintIni会社
                .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
                If gintSyohnTenpoLock = 1 Then
                    .mintInTenpo = 0
                End If
                .mblnInColorNameType = gblnColorNameType
                .mblnInSizeNameType = gblnSizeNameType
                .mbln初期表示 = False
                If gblnMultiSelect And mrsMEISAI.ActiveMRowIndex = mrsMEISAI.MaxMRows - 1 Then
                    .mblnMultiSelect = True
                Else
                    .mblnMultiSelect = False
                End If
                .ShowDialog()
                ' Me も再表示
                Me.Refresh()

                If .mblnOutFlag = True Then
                    If .mblnMultiSelect Then
                        subAdd_MrsGrid(.mlstOutCD)
                    Else
                        mrsMEISAI.ActiveCell.Text = .mlngOutCD.ToString
                    End If
                End If
            End With

        End If
    End Sub

    Private Sub mrsMEISAI_LeaveCell(sender As Object, e As MLeaveCellEventArgs) Handles mrsMEISAI.LeaveCell
        Dim intMRow As Integer = mrsMEISAI.ActiveMRowIndex
        Dim blnゼロModify As Boolean = False

        ' 行カーソル矢印移動は 移動時入力チェックは実行不要
        If e.MoveStatus <> MoveStatus.ArrowKeyDownIsPressed _
            AndAlso e.MoveStatus <> MoveStatus.ArrowKeyUpIsPressed Then
            ' The flag is True for every move except Up and Down arrows. Passed as bln矢印key, True
            ' lets unchanged prices skip recalculation. Up and Down moves therefore re-run the
            ' price calculation.
            blnゼロModify = True
        End If

        ' On failure, Cancel keeps the cursor in the cell. On success the row is redrawn from
        ' gudtMeisai and the total redone.
        If fncCheckSet_MrsValue(sender, blnゼロModify) = True Then
            Call subDisp_MeisaiArray(intMRow)
            Call subTotal_Mrs()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub mrsMEISAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.Validated
        ' Runs when focus leaves the grid. Passing False makes the price cells always recalculate.
        Dim bln矢印key As Boolean = False
        Dim intMRow As Integer = mrsMEISAI.ActiveMRowIndex

        ' Skipped when there is no active row or while checks are cancelled, for example when a
        ' function key takes focus.
        If intMRow < 0 Or mblnChk_Cancel = True Then
            Exit Sub
        End If

        ' 行カーソル矢印移動は 移動時入力チェックは実行不要
        If fncCheckSet_MrsValue(sender, bln矢印key) = True Then
            Call subDisp_MeisaiArray(intMRow)
            Call subTotal_Mrs()
        Else
            ' On failure, focus is pulled back into the grid unless the failing row is the last
            ' one, the empty entry row.
            If intMRow + 1 < mrsMEISAI.MaxMRows Then
                mrsMEISAI.Focus()
                ' グリット内での移動自体が阻まれた時
                mblnFlgMrsNG = True
            End If
        End If

    End Sub

    Private Function fncCheckSet_MrsValue(ByVal sender As Object, _
                                          ByVal bln矢印key As Boolean) As Boolean
        Dim dec金額 As Decimal
        dec金額 = 0
        ' Checks the active cell and applies it to gudtMeisai(row + 1). Returns False to keep the
        ' user in the cell. bln矢印key True lets unchanged prices skip recalculation.
        Dim intMRow As Integer = mrsMEISAI.ActiveMRowIndex
        Dim intSITEN As Integer = 0    '部門別単位の税区分(1:内税,2:外税)
        Dim strERR As String = ""
        Dim decDKIN, decUKIN As Decimal

        ' (選択行)数量変更時の計算結果
        Dim decKOSUTotal As Decimal

        ' 商品限度行で入力を差止める
        If gintMAX伝票行 <= intMRow Then
            ' Rows are 0-based. With a limit of 50, row index 50, the 51st row, is refused and
            ' deleted.
            strERR = "登録は最大 " & gintMAX伝票行 & "行までです。  追加出来ません。"
            MessageBox.Show( _
                strERR, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)
            mrsMEISAI.KeyAction(MKeyAction.Delete)
            Return False
        End If

        ' Keeps gudtMeisai at least one entry longer than the row count, since row r uses index r
        ' + 1. With length 6 and 6 rows, both arrays become ReDim(11), twelve entries.
        If gudtMeisai.Length <= mrsMEISAI.MaxMRows Then
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 5)
            ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + 5)
        End If

        Select Case mrsMEISAI.ActiveCellKey
            Case "JAN"
                ' 棚卸では未使用の商品は登録がなく、未使用でのエラーとするため
                If mrsMEISAI.ActiveCell.Text = "0" Then
                    ' A 0 code is accepted only on the last row, so the entry row can be left
                    ' blank; on any other row it is refused.
                    If intMRow = mrsMEISAI.MaxMRows - 1 Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf Not fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel) Then
                    Return False
                ElseIf gudtMeisai(intMRow + 1).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) Then
                    ' An unchanged code keeps the line as it is on every move, so edited prices
                    ' stay.
                    ' 変わっていない
                    Return True
                End If
                ' For a new or changed code, the product and department are loaded into the row.
                ' The message is not shown while checks are cancelled.
                strERR = fncCell_JAN(intMRow, CLng(mrsMEISAI.ActiveCell.Text))

                If strERR <> "" Then
                    If Not mblnChk_Cancel Then
                        MessageBox.Show( _
                            strERR, _
                            "確認", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
                    End If
                    Return False
                End If

                ' 未使用対応
                If mrsMEISAI.MRows(intMRow).BackColor = Color.Orange Then
                    ' A line shown orange because of intTNAERR at load is cleared once a valid
                    ' code is entered.
                    mrsMEISAI.MRows(intMRow).BackColor = Color.GreenYellow
                    gudtMeisai(intMRow + 1).intTNAERR = 0
                End If

                ' 最終行なら行を追加
                If intMRow + 1 = mrsMEISAI.MaxMRows AndAlso
                   mrsMEISAI.MaxMRows <= gintMAX伝票行 Then

                    ' When the last row gets a code, it takes its line number as caption and a new
                    ' "*" entry row is added below, up to the line limit.
                    mrsMEISAI.RowHeaders(intMRow, 0, 0).Caption = (intMRow + 1).ToString
                    mrsMEISAI.MaxMRows += 1
                    mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"
                End If

            Case "KOSU"
                ' A changed quantity recalculates the four extensions; an unchanged one leaves
                ' them as they are.
                decKOSUTotal = CDec(mrsMEISAI.ActiveCell.Text)
                If gudtMeisai(intMRow + 1).decKOSU = decKOSUTotal Then
                Else
                    Call subSet_CellKOSU(intMRow, decKOSUTotal)
                End If

            Case "DKIN"
                decDKIN = CDec(mrsMEISAI.ActiveCell.Text)
                ' Prices are recalculated when they changed, or every time when bln矢印key is False.
                If gudtMeisai(intMRow + 1).decDKIN <> decDKIN _
                    Or bln矢印key = False Then
                    Call subCell_DKIN(intMRow, decDKIN)
                End If

            Case "UKIN"
                decUKIN = CDec(mrsMEISAI.ActiveCell.Text)
                If gudtMeisai(intMRow + 1).decUKIN <> decUKIN _
                    Or bln矢印key = False Then
                    Call subCell_UKIN(intMRow, decUKIN)
                End If

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Loads one product and its department for grid row intMRow. Returns "" on success, or the
    ''' not-registered message for product or department. On success it writes the department name
    ''' and stock to the row and resolves the tax class. It also saves the master prices as the
    ''' baseline in gudtIniValue(row + 1) and copies the product into gudtMeisai.
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer, ByVal lngJan As Long) As String

        '-----------------------------------------------------------------
        '   マスター整合性関連チェック
        '-----------------------------------------------------------------
        ' 商品マスターのコードに有無

        ReDim gobjSYOHN.mudtSYOHN(0)
        With gobjSYOHN
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtSYOHN(0).mlngCD = lngJan
        End With
        If gobjSYOHN.fnc商品_get = False Then
            Return gstrMsg商品未登録
        End If
        ReDim gobjBumon.mudtBUMON(0)          ' 一応初期化
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
        If gobjBumon.fnc部門_get = False Then
            Return gstrMsg部門未登録
        End If

        '部門名・在庫数の表示
        mrsMEISAI(intMRow, "ITEM").Value = gobjBumon.mudtBUMON(0).mstrNM
        mrsMEISAI(intMRow, "ZAIKO").Value = gobjSYOHN.mudtSYOHN(0).mdecZKOSU

        '　商品マスターの消費税区分が「部門マスター依存」の場合、部門マスター参照
        If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
            gobjSYOHN.mudtSYOHN(0).mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
        End If

        ' Baseline for subCell_DKIN and subCell_UKIN: when the entered price equals the master's,
        ' the master's tax-included price is reused.
        gudtIniValue(intMRow + 1).decDKIN = gobjSYOHN.mudtSYOHN(0).mdecDKIN
        gudtIniValue(intMRow + 1).decDKINS = gobjSYOHN.mudtSYOHN(0).mdecDKINS
        gudtIniValue(intMRow + 1).decUKIN = gobjSYOHN.mudtSYOHN(0).mdecUKIN
        gudtIniValue(intMRow + 1).decUKINS = gobjSYOHN.mudtSYOHN(0).mdecUKINS


        Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0), gobjBumon.mudtBUMON(0).mintSIZEKUBN)

        Return ""
    End Function

    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, _
                                   ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data, _
                                   ByVal intSIZEKUBN As Integer)
        ' Overwrites the row's product fields but keeps decKOSU. Replacing the code on a row
        ' therefore keeps the quantity and recomputes the extensions with the new prices: KOSU 3
        ' and DKIN 200 give DKEI 600.
        Dim i As Integer = intMRow + 1

        gudtMeisai(i).intLine = intMRow + 1
        gudtMeisai(i).intMKUBN = udtSYOHN.mintSETKUB
        gudtMeisai(i).intBGYO = 0
        gudtMeisai(i).intSDATE = fncCheck_CInt(txtSDate.Text)
        ' The time text is multiplied by 100: 1030 is stored as 103000, and sub表示_1伝票 divides by
        ' 100 to show it again.
        gudtMeisai(i).intSTIME = fncCheck_CInt(txtSTime.Text) * 100
        gudtMeisai(i).intTANA = fncCheck_CInt(txtTana.Text)
        gudtMeisai(i).lngTANTO = fncCheck_CLng(txtTanto.Text)

        gudtMeisai(i).intSIIRE = udtSYOHN.mintSIIRE
        gudtMeisai(i).intMAKER = udtSYOHN.mintMAKER
        gudtMeisai(i).intBUMON = udtSYOHN.mintBUMON
        gudtMeisai(i).lngJAN = udtSYOHN.mlngCD
        gudtMeisai(i).intITAK = udtSYOHN.mintITAK
        gudtMeisai(i).intTAXKUBN = udtSYOHN.mintSIRTAX
        gudtMeisai(i).decDKIN = udtSYOHN.mdecDKIN
        gudtMeisai(i).decDKINS = udtSYOHN.mdecDKINS
        gudtMeisai(i).decUKIN = udtSYOHN.mdecUKIN
        gudtMeisai(i).decUKINS = udtSYOHN.mdecUKINS
        gudtMeisai(i).decDKEI = gudtMeisai(i).decKOSU * gudtMeisai(i).decDKIN
        gudtMeisai(i).decDKEIS = gudtMeisai(i).decKOSU * gudtMeisai(i).decDKINS
        gudtMeisai(i).decUKEI = gudtMeisai(i).decKOSU * gudtMeisai(i).decUKIN
        gudtMeisai(i).decUKEIS = gudtMeisai(i).decKOSU * gudtMeisai(i).decUKINS
        ' Lines never saved (intGYO 0) start with SKUBN and TNAERR cleared; loaded lines keep
        ' theirs.
        If gudtMeisai(i).intGYO = 0 Then
            gudtMeisai(i).intSKUBN = 0
            gudtMeisai(i).intTNAERR = 0

        End If

        gudtMeisai(i).strHINBAN = udtSYOHN.mstrHINBAN
        gudtMeisai(i).intCOLONO = udtSYOHN.mintCOLONO
        gudtMeisai(i).intSIZENO = udtSYOHN.mintSIZENO
        gudtMeisai(i).intKISETU = udtSYOHN.mintKISETU
        gudtMeisai(i).intKIKAKCD1 = udtSYOHN.mintKIKAKCD1
        gudtMeisai(i).intKIKAKCD2 = udtSYOHN.mintKIKAKCD2
        gudtMeisai(i).intKIKAKCD3 = udtSYOHN.mintKIKAKCD3
        gudtMeisai(i).intKIKAKCD4 = udtSYOHN.mintKIKAKCD4
        gudtMeisai(i).intKIKAKCD5 = udtSYOHN.mintKIKAKCD5
        gudtMeisai(i).intKIKAKCD6 = udtSYOHN.mintKIKAKCD6
        gudtMeisai(i).intHINKUBN1 = udtSYOHN.mintHINKUBN1
        gudtMeisai(i).intHINKUBN2 = udtSYOHN.mintHINKUBN2
        gudtMeisai(i).intGENKA = udtSYOHN.mintGENKA
        gudtMeisai(i).intPRES = udtSYOHN.mintPRES
        '                     ' 画面用　
        gudtMeisai(i).intJAN_Flag = 0
        gudtMeisai(i).strNAME = udtSYOHN.mstrNM

        gudtMeisai(i).strCOLONAME = udtSYOHN.mstrCOLOR
        gudtMeisai(i).strSIZENAME = udtSYOHN.mstrSSIZE

        ' マスターチェック対応
        gudtMeisai(i).intSIRTAX = udtSYOHN.mintSIRTAX

    End Sub

    Private Sub subSet_CellKOSU(ByVal intMRow As Integer, ByVal decKOSU As Decimal)
        Dim i As Integer = intMRow + 1
        With gudtMeisai(i)

            .decKOSU = decKOSU
            .decDKEI = gudtMeisai(i).decDKIN * gudtMeisai(i).decKOSU
            .decDKEIS = gudtMeisai(i).decDKINS * gudtMeisai(i).decKOSU
            .decUKEI = gudtMeisai(i).decUKIN * gudtMeisai(i).decKOSU
            .decUKEIS = gudtMeisai(i).decUKINS * gudtMeisai(i).decKOSU

        End With
    End Sub

    Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKINN As Decimal)
        Dim i As Integer = intMRow + 1
        With gudtMeisai(i)
            .decDKIN = decDKINN
            ' Tax classes 0 and 1: if the entered price equals the master's, the stored
            ' tax-included price is reused; otherwise fncGet税込額 derives one with gint端数処理 and the
            ' line's department. Class 2 makes both prices equal, and other classes leave DKINS
            ' unchanged. With a master pair of 1000 and 1100, typing 1000 restores 1100, while 900
            ' goes to fncGet税込額.
            Select Case .intTAXKUBN
                Case 0, 1
                    ' 内税の時の下代単価小計の計算
                    If gudtIniValue(i).decDKIN = decDKINN Then
                        .decDKINS = gudtIniValue(i).decDKINS
                    Else
                        .decDKINS = fncGet税込額(.decDKIN, gint端数処理, .intBUMON)
                    End If

                Case 2
                    .decDKINS = decDKINN

            End Select
            .decDKEI = gudtMeisai(i).decDKIN * gudtMeisai(i).decKOSU
            .decDKEIS = gudtMeisai(i).decDKINS * gudtMeisai(i).decKOSU

        End With
    End Sub

    Private Sub subCell_UKIN(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim i As Integer = intMRow + 1
        With gudtMeisai(i)
            .decUKIN = decUKINN
            ' Same rules as subCell_DKIN, applied to the UKIN pair.
            Select Case .intTAXKUBN
                Case 0, 1
                    ' 内税の時の上代単価小計の計算
                    If gudtIniValue(i).decUKIN = decUKINN Then
                        .decUKINS = gudtIniValue(i).decUKINS
                    Else
                        .decUKINS = fncGet税込額(.decUKIN, gint端数処理, .intBUMON)
                    End If

                Case 2
                    .decUKINS = decUKINN

            End Select
            .decUKEI = gudtMeisai(i).decUKIN * gudtMeisai(i).decKOSU
            .decUKEIS = gudtMeisai(i).decUKINS * gudtMeisai(i).decKOSU

        End With
    End Sub

    '
    Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)
        Dim i As Integer = intMRow + 1

        mrsMEISAI(intMRow, "JAN").Value = gudtMeisai(i).lngJAN
        mrsMEISAI(intMRow, "JAN_NM").Value = gudtMeisai(i).strNAME
        mrsMEISAI(intMRow, "HINBAN").Value = gudtMeisai(i).strHINBAN
        ' Colour and size names come from the local tables unless the name-type flags say the
        ' product's own names are used.
        If gblnColorNameType = False Then
            gudtMeisai(i).strCOLONAME = fncGetNM_MyTable(gdtbCOLOR, gudtMeisai(i).intCOLONO)
        End If
        If gblnSizeNameType = False Then
            gudtMeisai(i).strSIZENAME = fncGetSIZE_NM(6, gudtMeisai(i).intSIZENO)
        End If
        mrsMEISAI(intMRow, "SIZE_A").Value = gudtMeisai(i).strSIZENAME
        mrsMEISAI(intMRow, "COLOR").Value = gudtMeisai(i).strCOLONAME
        mrsMEISAI(intMRow, "KOSU").Value = gudtMeisai(i).decKOSU
        mrsMEISAI(intMRow, "DKIN").Value = gudtMeisai(i).decDKIN
        mrsMEISAI(intMRow, "UKIN").Value = gudtMeisai(i).decUKIN

    End Sub

    Private Sub subDisp_MrsGrid(ByVal udtkey As clsTNAT.ClsTNAT.Data_Key, _
                                ByVal intM_Raed_Max As Integer)
        Dim i, ii As Integer
        ' One row per loaded line plus the empty entry row; gudtMeisai(1..n) fill rows 0..n-1.
        mrsMEISAI.MaxMRows = intM_Raed_Max + 1
        For i = 1 To intM_Raed_Max
            ii = i - 1
            ReDim gobjSYOHN.mudtSYOHN(0)
            gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSYOHN.mudtSYOHN(0).mintTENPO = udtkey.intTENPO
            gobjSYOHN.mudtSYOHN(0).mlngCD = gudtMeisai(i).lngJAN

            ' Product name and stock are refreshed from the master. When the product is not found,
            ' those two cells are not set and the saved line data is still shown.
            If gobjSYOHN.fnc商品_get Then
                gudtMeisai(i).strNAME = gobjSYOHN.mudtSYOHN(0).mstrNM
                mrsMEISAI(ii, "JAN_NM").Value = gudtMeisai(i).strNAME
                mrsMEISAI(ii, "ZAIKO").Value = gobjSYOHN.mudtSYOHN(0).mdecZKOSU
            End If

            If gblnColorNameType Then
                gudtMeisai(i).strCOLONAME = _
                    gobjSYOHN.mudtSYOHN(0).mstrCOLOR

            Else
                gudtMeisai(i).strCOLONAME = _
                    fncGetNM_MyTable(gdtbCOLOR, gudtMeisai(i).intCOLONO)

            End If
            If gblnSizeNameType Then
                gudtMeisai(i).strSIZENAME = _
                    gobjSYOHN.mudtSYOHN(0).mstrSSIZE

            Else
                gudtMeisai(i).strSIZENAME = _
                    fncGetSIZE_NM(6, gudtMeisai(i).intSIZENO)

            End If

            mrsMEISAI(ii, "JAN").Value = gudtMeisai(i).lngJAN
            mrsMEISAI(ii, "HINBAN").Value = gudtMeisai(i).strHINBAN
            mrsMEISAI(ii, "SIZE_A").Value = gudtMeisai(i).strSIZENAME
            mrsMEISAI(ii, "COLOR").Value = gudtMeisai(i).strCOLONAME

            mrsMEISAI(ii, "ITEM").Value = fncGetNM_MyTable(gdtbBUMON, gudtMeisai(i).intBUMON)

            mrsMEISAI(ii, "KOSU").Value = gudtMeisai(i).decKOSU
            mrsMEISAI(ii, "DKIN").Value = gudtMeisai(i).decDKIN
            mrsMEISAI(ii, "UKIN").Value = gudtMeisai(i).decUKIN
            ' Lines saved with a nonzero intTNAERR are shown orange; entering a valid code clears
            ' the mark.
            If gudtMeisai(i).intTNAERR <> 0 Then
                mrsMEISAI.MRows(ii).BackColor = Color.Orange
            End If
            ' The saved prices become the baseline, so re-entering a saved price brings back its
            ' saved tax-included value.
            gudtIniValue(i).decDKIN = gudtMeisai(i).decDKIN
            gudtIniValue(i).decDKINS = gudtMeisai(i).decDKINS
            gudtIniValue(i).decUKIN = gudtMeisai(i).decUKIN
            gudtIniValue(i).decUKINS = gudtMeisai(i).decUKINS

        Next
        '------------------------------------------------------------------
        ' 最終行に * マークを
        '------------------------------------------------------------------
        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"

    End Sub

    Private Sub subTotal_Mrs()
        Dim dec金額 As Decimal
        dec金額 = 0
        Dim i As Integer
        ' Leaves out the last, empty entry row. Quantities 2, 5 (deleted) and 3 give 5.
        For i = 0 To mrsMEISAI.MaxMRows - 2

            ' 取消チェックの無い行の数量を合計
            If CInt(mrsMEISAI(i, "chkDelete").Value) = 0 Then
                dec金額 += gudtMeisai(i + 1).decKOSU
            End If
        Next
        With Me
            .lblTkosu.Text = Format(dec金額, "##,###,###,##0")
        End With
    End Sub

    Private Function fncMake棚卸Data(ByVal enmMode As 処理Mode) As Integer
        Dim intIndex As Integer
        Dim intNo As Integer
        ' Returns 0 or a positive component count on success, or a negative value when a set
        ' component's product is missing.
        Dim intRes As Integer = 0
        Dim lstBara As New List(Of clsTNAT.ClsTNAT.Data_M)
        Dim intMaxLen As Integer = 10

        With gobjTNATZ
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = 1         '1固定
            .mudtKey.intHTNO = fncCheck_CInt(txtTanmatu.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)

            For intIndex = 0 To mrsMEISAI.MaxMRows - 2
                ' Set items (intMKUBN 1) that are not deleted, have a nonzero quantity and no
                ' intTNAERR are expanded into lstBara. The first failure stops the loop.
                intNo = intIndex + 1
                ' セット商品なら構成商品（バラ）を作成
                If gudtMeisai(intNo).intMKUBN = 1 AndAlso
                  gudtMeisai(intNo).intchkDelete = 0 AndAlso
                  gudtMeisai(intNo).decKOSU <> 0 AndAlso
                  gudtMeisai(intNo).intTNAERR = 0 Then

                    intRes = fncAdd棚卸バラ(gudtMeisai(intNo), lstBara)
                    If intRes < 0 Then
                        Exit For
                    End If
                End If

                ' カラー・サイズ名称を最大バイト数に切り詰め
                ' Colour and size names are cut to intMaxLen bytes, 10, before storing.
                gudtMeisai(intNo).strCOLONAME = fncTrimByteSize(gudtMeisai(intNo).strCOLONAME, intMaxLen)
                gudtMeisai(intNo).strSIZENAME = fncTrimByteSize(gudtMeisai(intNo).strSIZENAME, intMaxLen)
                gudtMeisai(intNo).intSDATE = fncCheck_CInt(txtSDate.Text)
                gudtMeisai(intNo).intSTIME = fncCheck_CInt(txtSTime.Text) * 100
            Next

            ' mudtM takes the whole line array, spare entries included; the caller's mintM_udt_Max
            ' says how many are filled. mudtMB gets one slot more than the component count and is
            ' filled from index 1, so slot 0 stays unused as in gudtMeisai. Three components give
            ' length 4.
            ReDim gobjTNATZ.mudtM(gudtMeisai.Length)
            ReDim gobjTNATZ.mudtMB(lstBara.Count)
            gobjTNATZ.mudtM = gudtMeisai
            lstBara.CopyTo(gobjTNATZ.mudtMB, 1)

        End With
        Return intRes
    End Function

    Private Function fncAdd棚卸バラ(ByVal udtM As clsTNAT.ClsTNAT.Data_M, _
                                     ByRef lstBara As List(Of clsTNAT.ClsTNAT.Data_M)) As Integer
        ' Builds one line per set-master entry and appends it to lstBara. Returns the component
        ' count, a count of 0 or less from fncGetAll unchanged, or -1 when a component's product
        ' is not found.
        Dim i, intIndex2, intCnt As Integer
        Dim blnFind As Boolean
        Dim udtKind2 As clsTNAT.ClsTNAT.Data_M = Nothing

        intCnt = 0
        i = 0
        '----------------------------------------------------
        '   セット構成の取得
        '----------------------------------------------------
        With gobjSETMF
            .mintKaisya = gintIni会社
            .mintTenpo = fncCheck_CInt(txtTenpo.Text)
            .mlngCd = udtM.lngJAN
            If gintSyohnTenpoLock = 1 Then
                .mintTenpo = 0
            End If

        End With

        ' fncGetAll fills mudtSETMF from index 1; a count of 0 or less returns at once with
        ' nothing added.
        intIndex2 = gobjSETMF.fncGetAll
        If intIndex2 <= 0 Then
            Return intIndex2
        End If

        For i = 1 To intIndex2
            ' Cleared before every lookup so that no field carries over from the previous
            ' component.
            gobjSYOHN.sub商品_Clear_All()
            With gobjSYOHN
                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)
                .mudtSYOHN(0).mlngCD = gobjSETMF.mudtSETMF(i).mlngJAN
            End With
            blnFind = gobjSYOHN.fnc商品_get

            If blnFind Then
                ' intLine ties each component to its set's line, and intBGYO is the component's
                ' row in the set master.
                udtKind2.intLine = udtM.intLine
                udtKind2.intMKUBN = gobjSYOHN.mudtSYOHN(0).mintSETKUB
                udtKind2.intBGYO = gobjSETMF.mudtSETMF(i).mintGYO
                udtKind2.intSDATE = udtM.intSDATE
                udtKind2.intSTIME = udtM.intSTIME

                udtKind2.intTANA = udtM.intTANA
                udtKind2.lngTANTO = fncCheck_CLng(txtTanto.Text)

                udtKind2.intSIIRE = gobjSYOHN.mudtSYOHN(0).mintSIIRE
                udtKind2.intMAKER = gobjSYOHN.mudtSYOHN(0).mintMAKER
                udtKind2.intBUMON = gobjSYOHN.mudtSYOHN(0).mintBUMON
                udtKind2.lngJAN = gobjSETMF.mudtSETMF(i).mlngJAN
                udtKind2.intITAK = gobjSYOHN.mudtSYOHN(0).mintITAK
                udtKind2.intTAXKUBN = gobjSYOHN.mudtSYOHN(0).mintSIRTAX
                '　消費税区分が「部門マスター依存」の場合、部門マスター参照
                If udtKind2.intTAXKUBN = 9 Then
                    ReDim gobjBumon.mudtBUMON(0)
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = udtKind2.intBUMON
                    If gobjBumon.fnc部門_get Then udtKind2.intTAXKUBN = gobjBumon.mudtBUMON(0).mintSIRTAX
                End If
                ' 数量は個数をかけ算
                udtKind2.decKOSU = gobjSETMF.mudtSETMF(i).mdecKOSU * udtM.decKOSU
                ' The quantity is multiplied above: 2 per set on a line of 3 sets gives 6. The
                ' prices come from the set master, not the product master.
                udtKind2.decDKIN = gobjSETMF.mudtSETMF(i).mdecDKIN
                udtKind2.decDKINS = gobjSETMF.mudtSETMF(i).mdecDKINS
                udtKind2.decUKIN = gobjSETMF.mudtSETMF(i).mdecUKIN
                udtKind2.decUKINS = gobjSETMF.mudtSETMF(i).mdecUKINS

                udtKind2.decDKEI = udtKind2.decKOSU * udtKind2.decDKIN
                udtKind2.decDKEIS = udtKind2.decKOSU * udtKind2.decDKINS
                udtKind2.decUKEI = udtKind2.decKOSU * udtKind2.decUKIN
                udtKind2.decUKEIS = udtKind2.decKOSU * udtKind2.decUKINS

                udtKind2.intSKUBN = 0
                udtKind2.intTNAERR = 0
                udtKind2.intchkDelete = 0
                udtKind2.strHINBAN = gobjSYOHN.mudtSYOHN(0).mstrHINBAN

                udtKind2.intCOLONO = gobjSYOHN.mudtSYOHN(0).mintCOLONO
                udtKind2.intSIZENO = gobjSYOHN.mudtSYOHN(0).mintSIZENO
                udtKind2.intKISETU = gobjSYOHN.mudtSYOHN(0).mintKISETU
                udtKind2.intKIKAKCD1 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD1
                udtKind2.intKIKAKCD2 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD2
                udtKind2.intKIKAKCD3 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD3
                udtKind2.intKIKAKCD4 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD4
                udtKind2.intKIKAKCD5 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD5
                udtKind2.intKIKAKCD6 = gobjSYOHN.mudtSYOHN(0).mintKIKAKCD6
                udtKind2.intHINKUBN1 = gobjSYOHN.mudtSYOHN(0).mintHINKUBN1
                udtKind2.intHINKUBN2 = gobjSYOHN.mudtSYOHN(0).mintHINKUBN2
                udtKind2.intGENKA = gobjSYOHN.mudtSYOHN(0).mintGENKA
                udtKind2.intPRES = gobjSYOHN.mudtSYOHN(0).mintPRES
                udtKind2.intJAN_Flag = 0

                udtKind2.strNAME = gobjSYOHN.mudtSYOHN(0).mstrNM
                udtKind2.strCOLONAME = gobjSYOHN.mudtSYOHN(0).mstrCOLOR
                udtKind2.strSIZENAME = gobjSYOHN.mudtSYOHN(0).mstrSSIZE

                ' マスターチェック対応
                udtKind2.intSIRTAX = gobjSYOHN.mudtSYOHN(0).mintSIRTAX

                lstBara.Add(udtKind2)

            Else
                intIndex2 = -1
                Exit For

            End If

        Next i

        Return intIndex2
    End Function

    Private Sub subAdd_MrsGrid(ByVal lstJan As List(Of Long))

        Dim intMRow As Integer
        ' The current entry row; the active cell returns there after the additions.
        Dim intMax As Integer = mrsMEISAI.MaxMRows - 1
        Dim strGuid As String = ""

        ' Grows both arrays once for all the codes plus spare entries, so indexes up to the new
        ' last row fit.
        ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + lstJan.Count + 5)
        ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + lstJan.Count + 5)
        For Each JanCode As Long In lstJan
            ' Each code goes into the current last row, which becomes a numbered line, and a new
            ' entry row is added. With 4 rows and 2 codes, rows 3 and 4 are filled and MaxMRows
            ' ends at 6.
            intMRow = mrsMEISAI.MaxMRows - 1
            ' 商品限度行で入力を差止める　複数選択時
            If gintMAX伝票行 <= intMRow Then
                strGuid = "登録は最大 " & gintMAX伝票行 & "行までです。  追加出来ません。"
                MessageBox.Show( _
                    strGuid, _
                    "確認", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Warning)
                mrsMEISAI.KeyAction(MKeyAction.Delete)
                Exit For
            End If

            mrsMEISAI.RowHeaders(intMRow, 0, 0).Caption = (intMRow + 1).ToString
            ' A failing code stops the loop; the codes before it stay.
            strGuid = fncCell_JAN(intMRow, JanCode)

            If strGuid <> "" Then
                strGuid = strGuid + " 商品ｺｰﾄﾞ：" + JanCode.ToString + vbCrLf + "   　　　　登録を中止します。"
                MessageBox.Show( _
                strGuid, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)

                Exit For
            End If

            Call subDisp_MeisaiArray(intMRow)

            mrsMEISAI.MaxMRows += 1
        Next JanCode

        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"

        With mrsMEISAI
            .ActivePosition = New MPosition(intMax, 6, 0)
        End With
    End Sub

#Region "変更　データ　処理"

    '-----------------------------------------------------------------------------
    ' 変更処理用入力関連処理
    '-----------------------------------------------------------------------------
    ' ヘッダーキー情報チェック
    Private Function ChangeKeyValue() As Boolean

        ' Compares store, kind, terminal and slip number of the key built from the screen with
        ' mudtReadKey. Company and sequence are not compared.
        With gobjTNATZ
            If .mudtKey.intTENPO = mudtReadKey.intTENPO AndAlso _
                .mudtKey.intKUBN = mudtReadKey.intKUBN AndAlso _
                    .mudtKey.intHTNO = mudtReadKey.intHTNO AndAlso _
                        .mudtKey.intDENP = mudtReadKey.intDENP Then
                Return False
            End If
        End With

        ' 変更された項目がある
        Return True

    End Function

    ' *** (実行時、キーが変わっている時）一伝票中の 部門 と　商品コードのチェック処理 ***
    Private Function Check_JanBumon() As Integer
        ' Returns the 1-based number of the first non-deleted line whose product is missing or has
        ' a nonzero mintDELDATE, or whose department is missing; 0 when all pass. A line with code
        ' 0 skips the product check but still needs its department.
        Dim i, intTENPO As Integer
        Dim blnFind As Boolean = False

        intTENPO = fncCheck_CInt(txtTenpo.Text)
        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)
        ' gudtMeisai indexes 1 to MaxMRows - 1 cover the filled rows and leave out the entry row.
        For i = 1 To mrsMEISAI.MaxMRows - 1
            With gudtMeisai(i)
                If .intchkDelete = 0 Then
                    If .lngJAN > 0 Then
                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                        gobjSYOHN.mudtSYOHN(0).mintTENPO = intTENPO
                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                        blnFind = gobjSYOHN.fnc商品_get
                        ' *** 削除された商品は未登録同様
                        If blnFind Then
                            If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then
                                blnFind = False
                            End If
                        End If
                    Else
                        ' 欠品行は問題無し
                        blnFind = True
                    End If
                    ' 上記が欠品でも見つかった時の処理
                    If blnFind Then
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                        blnFind = gobjBumon.fnc部門_get
                    End If
                    If blnFind = False Then
                        Return i
                    End If

                End If

            End With
        Next
        Return 0
    End Function

#End Region

    Private Function fncGet_1伝票() As Boolean
        Dim strERR As String = ""
        Dim intDensu As Integer
        Dim blnFind As Boolean = False

        ' Needs exactly one slip for the screen key. None or several show a warning, and several
        ' also point to F11 search.
        intDensu = fncGetDenpCount()
        If intDensu < 0 Then
            strERR = "伝票番号のチェック エラー。"
        End If
        If intDensu = 0 Then
            strERR = "この棚卸伝票はありません。"
        End If
        If intDensu > 1 Then
            strERR = "この棚卸伝票は複数あります。" & "  F11 検索 で選択して下さい。"
        End If

        ' 伝票の無いエラーならメッセージ表示
        If strERR <> "" Then
            strERR += vbCrLf & "処理を中止します"
            MessageBox.Show( _
                strERR, _
                "確認", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Warning)

            Return blnFind
        End If

        ' １枚なら
        blnFind = gobjTNATZ.FncTNATZ_SEQ_Get()      ' 件数把握用に一度リード
        If blnFind Then
            blnFind = gobjTNATZ.FncTNATZ_DATA_Get()
        End If
        Return blnFind

    End Function

    ' *** 変更　データ　処理前半部分（データの取得表示まで）***
    Private Sub sub表示_1伝票()
        Dim strERR As String = ""

        ' gintReadMax keeps the loaded line count for the delete that runs when the key is
        ' changed.
        gintReadMax = gobjTNATZ.mintM_Raed_Max
        ReDim gudtMeisai(gintReadMax + 5)
        ' マスター予備構造体
        ReDim gudtIniValue(gintReadMax + 5)

        ' Both arrays get read max plus six entries, so CopyTo needs mudtM to be no longer than
        ' that.
        gobjTNATZ.mudtM.CopyTo(gudtMeisai, 0)
        ' 一覧の作成
        Call subDisp_MrsGrid(gobjTNATZ.mudtKey, gintReadMax)

        ' 数量合計関連処理はMrs操作後
        Call subTotal_Mrs()

        '処理区分によるファンクションキー設定
        Call sub処理区分Fkey設定(genmMode)

        With Me
            .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            ' Staff, shelf and time are taken from the first line; a stored 103000 shows as 10:30.
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
            .txtTana.Text = gudtMeisai(1).intTANA.ToString
            .txtSTime.Text = Format(gudtMeisai(1).intSTIME \ 100, "00:00")
        End With

        ' 検索時の棚卸キー情報を保存
        mudtReadKey = gobjTNATZ.mudtKey

        ' 削除 or ヘッダー変更不可ならヘッダーキー部を無効に
        If genmMode = 処理Mode.削除 Or gblnUpdateHedda = False Then
            ' The key panel is locked in 削除, or when gblnUpdateHedda forbids header edits;
            ' sub画面初期化(False) opens it again.
            pnlKey.Enabled = False
        End If

        ' データ表示後の追加処理
        If genmMode = 処理Mode.変更 Then
            mrsMEISAI.Focus()
            mrsMEISAI.KeyAction(MKeyAction.EnterCell)
            mrsMEISAI.KeyAction(MKeyAction.BeginInCol)
        ElseIf genmMode = 処理Mode.削除 Then
            ' In 削除, focus goes to the F12 button, since the grid is read-only.
            CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
            CntFP.cntsubFP_Disp(Fフリー)

            CntFP.cntsubFP_Focus(F実行)
        End If

    End Sub

    ' 伝票番号チェック関連処理
    Private Function fnc検索_FrmDENP_GET() As Boolean
        Dim blnEND As Boolean = False

        ' Sets up the slip search with the company, the screen store and empty filters. On a
        ' choice it fills date, store, terminal and slip number on screen, and puts the full key,
        ' kind and sequence included, into gobjTNATZ.mudtKey. Returns True only when a slip was
        ' chosen.
        With mobjDENP_Get

            .mcnnMate = gobjCommDB.mcnnMate
            .gintInMode = 1     '検索sql切替えDefault=1 'Ver4.0..add
            .gintInDenpNo = 39     '自Program用機能番号
            .gintInIKaisya = gintIni会社
            .gintIn区分 = 0                     ' 区分(1～)　 0 なら検索無し
            .gintIn処理日付 = 99999999
            .gintIn伝票日付 = 99999999
            .gintIn店舗 = fncCheck_CInt(txtTenpo.Text)
            .glngIn担当者 = 0
            .gintIn伝票番号 = 0
            .gintIn棚番号 = 0
            .gintIn端末番号 = 0
        End With

        mobjDENP_Get.ShowDialog()
        ' Me も再表示
        Me.Refresh()

        If mobjDENP_Get.gblnOutFlag Then
            With mobjDENP_Get
                ' An eight-digit value gets slashes after the fourth and sixth digits: 12345678
                ' shows as 1234/56/78.
                Me.txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
                Me.txtTenpo.Text = .gintOut店舗.ToString
                Me.txtTanmatu.Text = .gintOut端末番号.ToString
                Me.txtDenp.Text = .gintOut伝票番号.ToString
            End With

            ' 全てのキー情報を取得
            With gobjTNATZ
                .mintKaisya = gintIni会社
                .mudtKey.intKAISYA = gintIni会社
                .mudtKey.intHTNO = mobjDENP_Get.gintOut端末番号
                .mudtKey.intTENPO = mobjDENP_Get.gintOut店舗
                .mudtKey.intKUBN = mobjDENP_Get.gintOut区分
                .mudtKey.intDENP = mobjDENP_Get.gintOut伝票番号
                .mudtKey.intSEQ = mobjDENP_Get.gintOut連番
            End With

            blnEND = True

        End If

        Return blnEND

    End Function

    '-----------------------------------------------------------------------------
    '   マスター検索処理
    '-----------------------------------------------------------------------------

    ' 検索条件、機能種別による分岐
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, _
                                        Optional ByVal lblNM As Label = Nothing) As Long
        ' -1 is returned when nothing is chosen.
        Dim lngCD As Long = -1
        With gFrmMs_Get
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0
            ' The picker takes the absolute value, but intMaster keeps its sign for the branch
            ' after the choice. -14 and 14 open the same list and differ only there.
            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社

            Select Case .mintInMaster
                Case 3
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "店舗:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                Case 5
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "部門:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                Case 8
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "仕入先:"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999

                Case Else
                    ' 該当無し
            End Select

            ' A condition row needs a taller dialog: 500, or 525 with two rows.
            If .mblnInCond1_Flag Then
                .Height = 500
                If .mblnInCond2_Flag Then
                    .Height = 500 + 25
                End If
            End If

        End With

        ' Checks are off while the dialog has focus, so the field being left is not validated.
        mblnChk_Cancel = True

        gFrmMs_Get.ShowDialog()

        ' *** MasterGetから復帰
        mblnChk_Cancel = False
        With gFrmMs_Get
            If .mblnOutFlag Then

                ' Masterによって、Focus点が違う 
                Select Case intMaster

                    ' The chosen staff code is signed in through subTANTO_Get(True), with the
                    ' password check. mblnChk_Cancel was reset just before, so that check runs.
                    Case -14
                        ' *** 担当者番号の入力
                        CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        subTANTO_Get(True)

                    Case 5
                        ' 次項目へ移動しない
                        Exit Select

                    Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                End Select
                lngCD = .mlngOutCD
                If lblNM IsNot Nothing Then
                    lblNM.Text = .mstrOutNM.TrimEnd()
                End If
            End If
        End With

        Return lngCD

    End Function

    '-----------------------------------------------------------------------------
    ' 各種データ取得処理　共通関連処理
    '-----------------------------------------------------------------------------

    Private Function fncGetDenpCount() As Integer
        ' 棚卸伝票の件数取得

        gobjTNATZ.mintKaisya = gintIni会社
        ' Builds gobjTNATZ.mudtKey from the screen with kind 1, the same key fncMake棚卸Data builds,
        ' so callers see this key on gobjTNATZ afterwards.
        With gobjTNATZ
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intHTNO = fncCheck_CInt(txtTanmatu.Text)
            .mudtKey.intTENPO = fncCheck_CInt(txtTenpo.Text)
            .mudtKey.intKUBN = 1 '棚卸
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
        End With
        ' SEQ 0:以外=件数 / 0=エラー or なし
        Return gobjTNATZ.FncTNATZ_Check_SEQ()
    End Function

End Class
