' 代替部品 (stand-in): パスワード入力画面 — replaces the maker's password dialog, not the original code.
Namespace FrmPassWard
    ' 数字のパスワードを入力。共通設定のパスワードと一致すれば Yes、それ以外は No
    Public Class frmPassW
        Inherits Form
        Public mintPassWord As Integer    ' 入力された番号
        Private mtxt As New TextBox With {.PasswordChar = "*"c, .MaxLength = 9, .Location = New Point(12, 12), .Width = 180}

        Public Sub New()
            Text = "パスワード" : ClientSize = New Size(260, 80)
            FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent : ShowInTaskbar = False
            Controls.Add(mtxt)
            AddHandler mtxt.KeyPress, Sub(o, e) If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            AddHandler fncButtons(Me, DialogResult.No).Click, AddressOf btnOK_Click
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            mintPassWord = 0 : mtxt.Text = "" : ActiveControl = mtxt
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs)
            mintPassWord = CInt(Val(mtxt.Text))
            DialogResult = If(mintPassWord = CInt(Val(clsCommDB.mclsCommDB.fncXml読込().XmlPassWord)), DialogResult.Yes, DialogResult.No)
        End Sub
    End Class
End Namespace
