' 代替部品 (stand-in): NnsTextBox — replaces the maker's input text box library, not the original code.
Imports System.ComponentModel
Imports System.Globalization

Namespace NnsTextBox
    ' 入力制限・終了チェック・書式付きテキストボックス
    Public Class NnsTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            ALL = 0
            ANK_ONLY    ' 半角 (Shift-JIS 1 バイト) のみ
        End Enum
        Public Enum USE_MODE
            ALL = 0
            M_ONLY              ' 数値
            DATE_ONLY           ' 日付 yyyy/MM/dd
            ﾊｰﾌｸﾛｯｸ時分_Only    ' 24 時間制 HH:mm
        End Enum

        ' False の間は全 NnsTextBox の終了チェックを行わない (F1/F3 等のマウス押下時)
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.ALL
        Public Property NnsMode As USE_MODE = USE_MODE.ALL
        Public Property NnsDecimal As Integer = 0
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean = False
        Public Property NnsExitCheck As Boolean = True
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer = 32767
        Public Property NnsMaxValue As Decimal = 999999999D
        Public Property NnsMinValue As Decimal = 0D
        Public Property NnsMsg As String = "入力の値が正しくありません"
        Public Property NnsNextFocus As Boolean = True
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean = True
        Public Property Nnsﾏｲﾅｽ As Boolean = False

        ' キー入力の制限 (制御文字は通す)
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) Then Exit Sub
            Dim strNew As String = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar)
            If Not fncCharOK(e.KeyChar, strNew) OrElse fncByte(strNew) > NnsMaxByte Then e.Handled = True
        End Sub

        Private Function fncCharOK(ByVal c As Char, ByVal strNew As String) As Boolean
            Dim blnNum As Boolean = (c >= "0"c AndAlso c <= "9"c)
            If NnsOnlyChar <> "" AndAlso NnsOnlyChar.IndexOf(c) < 0 Then Return False
            If NnsCharMode = CHAR_MODE.ANK_ONLY AndAlso fncByte(c) > 1 Then Return False
            Select Case NnsMode
                Case USE_MODE.M_ONLY
                    If c = "-"c Then Return Nnsﾏｲﾅｽ AndAlso strNew.LastIndexOf("-"c) = 0
                    If c = "."c Then Return NnsDecimal > 0 AndAlso strNew.IndexOf("."c) = strNew.LastIndexOf("."c)
                    Return blnNum
                Case USE_MODE.DATE_ONLY : Return blnNum OrElse c = "/"c
                Case USE_MODE.ﾊｰﾌｸﾛｯｸ時分_Only : Return blnNum OrElse c = ":"c
            End Select
            Return True
        End Function

        Private Shared Function fncByte(ByVal str As String) As Integer
            Return System.Text.Encoding.GetEncoding(932).GetByteCount(str)
        End Function

        ' 値の検査と書式化。不正なら Nothing
        Private Function fncCheck(ByVal s As String) As String
            Dim dec As Decimal, dt As DateTime, ci As CultureInfo = CultureInfo.InvariantCulture
            If fncByte(s) > NnsMaxByte Then Return Nothing
            For Each c As Char In s
                If Not fncCharOK(c, s) Then Return Nothing
            Next
            Select Case NnsMode
                Case USE_MODE.M_ONLY
                    If Not Decimal.TryParse(s, NumberStyles.Number, ci, dec) OrElse dec < NnsMinValue OrElse dec > NnsMaxValue _
                        OrElse Decimal.Round(dec, Math.Max(NnsDecimal, 0)) <> dec Then Return Nothing
                    Return If(NnsFormat = "", s, dec.ToString(NnsFormat))
                Case USE_MODE.DATE_ONLY
                    If Not DateTime.TryParseExact(s, {"yyyyMMdd", "yyyy/M/d"}, ci, DateTimeStyles.None, dt) Then Return Nothing
                    Return (dt.Year * 10000 + dt.Month * 100 + dt.Day).ToString(If(NnsFormat = "", "0000/00/00", NnsFormat))
                Case USE_MODE.ﾊｰﾌｸﾛｯｸ時分_Only
                    If s.IndexOf(":"c) < 0 Then s = s.PadLeft(4, "0"c) : s = s.Insert(s.Length - 2, ":")
                    If Not DateTime.TryParseExact(s, "H:mm", ci, DateTimeStyles.None, dt) Then Return Nothing
                    Return (dt.Hour * 100 + dt.Minute).ToString(If(NnsFormat = "", "00:00", NnsFormat))
            End Select
            Return s
        End Function

        ' 終了チェック: 空欄は通す (空欄の判定は画面側)。不正ならメッセージを出して False
        Friend Function fncExitChk() As Boolean
            If Not (NnsExitCheck AndAlso NnsExitCheckSh) Then Return True
            Dim str As String = If(Text = "", "", fncCheck(Text))
            NnsErrValue = (str Is Nothing)
            If NnsErrValue Then
                MessageBox.Show(NnsMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Focus() : SelectAll()
                Return False
            End If
            If Text <> str Then Text = str
            Return True
        End Function

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If Not fncExitChk() Then e.Cancel = True : Exit Sub ' フォーカスを残す
            MyBase.OnValidating(e)
        End Sub

        ' Enter で次のコントロールへ (KeyDown イベントは画面側にも渡す)
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso NnsNextFocus AndAlso Not e.Handled Then
                Dim ctl As Control = If(CType(FindForm(), Control), Parent)
                If ctl IsNot Nothing Then ctl.SelectNextControl(Me, True, True, True, True)
                e.SuppressKeyPress = True
            End If
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then SelectAll()
        End Sub
    End Class
End Namespace
