' 代替部品 (stand-in): cntFkeyPanel — replaces the maker's function-key panel control, not the original code.
Namespace cntFkeyPanel
    ' F1～F24 (12 ボタン x 2 ページ) とメッセージ欄
    Public Class cntFkeyPanel
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean     ' キー有効
        Public mcntFPstrL_NAME(24) As String      ' ボタン上のラベル
        Public mcntFPstrB_NAME(24) As String      ' ボタンの文字
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""

        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)
        Public Event cntFkey_Down(ByVal e As Integer)

        Private mbtnF(11) As FButton
        Private mlblF(11) As Label
        Private mlblMsg As New Label With {.Location = New Point(4, 2), .Size = New Size(1004, 22), .BorderStyle = BorderStyle.Fixed3D,
                                           .BackColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft}
        Private mintPage As Integer = 1

        ' 左ボタン押下を既定処理 (フォーカス移動 → 入力欄の Validating) より先に通知するボタン
        Private Class FButton
            Inherits Button
            Public mintSlot As Integer
            Private ReadOnly Property Pnl As cntFkeyPanel
                Get
                    Return CType(Parent, cntFkeyPanel)
                End Get
            End Property
            ' 入力中の NnsTextBox が不正ならフォーカスを移さず押下を捨てる
            Protected Overrides Sub WndProc(ByRef m As Message)
                If m.Msg = &H201 AndAlso Enabled Then ' WM_LBUTTONDOWN
                    Pnl.subMouse(True, mintSlot)
                    Dim txt As NnsTextBox.NnsTextBox = TryCast(FindForm()?.ActiveControl, NnsTextBox.NnsTextBox)
                    If txt IsNot Nothing AndAlso Not txt.fncExitChk() Then Exit Sub
                End If
                MyBase.WndProc(m)
            End Sub
            Protected Overrides Sub OnClick(ByVal e As EventArgs)
                MyBase.OnClick(e)
                Pnl.subDown(mintSlot)
            End Sub
            Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
                MyBase.OnMouseUp(e)
                Pnl.subMouse(False, mintSlot)
            End Sub
            Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
                MyBase.OnMouseLeave(e)
                Pnl.subMouse(False, mintSlot)
            End Sub
        End Class

        Public Sub New()
            Size = New Size(1012, 100)
            Font = New Font("ＭＳ ゴシック", 9.75F)
            Controls.Add(mlblMsg)
            For i As Integer = 0 To 11
                Dim x As Integer = 4 + i * 82 + (i \ 4) * 14
                mlblF(i) = New Label With {.Location = New Point(x, 24), .Size = New Size(76, 16), .TextAlign = ContentAlignment.MiddleCenter}
                mbtnF(i) = New FButton With {.mintSlot = i, .Location = New Point(x, 40), .Size = New Size(76, 56), .TabStop = False,
                                             .UseVisualStyleBackColor = False}
                Controls.Add(mlblF(i))
                Controls.Add(mbtnF(i))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
        End Sub

        ' 1: 1 ページ目 (F1～F12)、2: 2 ページ目 (F13～F24)、5: メッセージのみ
        Public Sub cntsubFP_Disp(ByVal n As Integer)
            If n = 1 OrElse n = 2 Then
                mintPage = n
                For i As Integer = 0 To 11
                    Dim k As Integer = fncKey(i)
                    mlblF(i).Text = mcntFPstrL_NAME(k)
                    With mbtnF(i)
                        .Text = mcntFPstrB_NAME(k)
                        .BackColor = mcntFPcolBColor(k)
                        .ForeColor = mcntFPcolFColor(k)
                        .Enabled = mcntFPintF_FUNC(k)
                    End With
                Next
            End If
            mlblMsg.Text = mcntFPstrMsg
            Refresh()
        End Sub

        ' キーボードの F キー n (2 ページ目表示中は n + 12)
        Public Sub cntFkey_Down_Chk(ByVal n As Integer)
            If n <= 12 AndAlso mintPage = 2 Then n += 12
            If n >= 1 AndAlso n <= 24 AndAlso mcntFPintF_FUNC(n) Then RaiseEvent cntFkey_Down(n)
        End Sub

        Public Sub cntsubFP_Focus(ByVal n As Integer)
            mbtnF((n - 1) Mod 12).Focus()
        End Sub

        Private Function fncKey(ByVal intSlot As Integer) As Integer
            Return intSlot + 1 + (mintPage - 1) * 12
        End Function
        Private Sub subMouse(ByVal bln As Boolean, ByVal intSlot As Integer)
            RaiseEvent cntFkey_Mouse(bln, fncKey(intSlot))
        End Sub
        Private Sub subDown(ByVal intSlot As Integer)
            Dim k As Integer = fncKey(intSlot)
            If mcntFPintF_FUNC(k) Then RaiseEvent cntFkey_Down(k)
        End Sub
    End Class
End Namespace
