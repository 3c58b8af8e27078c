' 代替部品 (stand-in): 伝票検索画面 — replaces the maker's slip search dialog, not the original code.
Namespace FrmDENP_Get
    ' 店舗の棚卸伝票 (TNATZ) を1伝票1行で一覧し、1件選ぶ。条件は会社と店舗だけを使う
    Public Class frmDENP_Get
        Inherits Form
        Public mcnnMate As Npgsql.NpgsqlConnection
        Public gintInMode, gintInDenpNo, gintInIKaisya, gintIn区分, gintIn処理日付, gintIn伝票日付, gintIn店舗 As Integer
        Public glngIn担当者 As Long
        Public gintIn伝票番号, gintIn棚番号, gintIn端末番号 As Integer
        Public gblnOutFlag As Boolean
        Public gintOut処理日付, gintOut店舗, gintOut端末番号, gintOut伝票番号, gintOut区分, gintOut連番 As Integer
        Private mobjList As clsListPart

        Public Sub New()
            mobjList = New clsListPart(Me, "伝票検索", "日付:90,端末:50,伝票番号:80,SEQ:50,担当者:80,行数:-50", AddressOf subChoose)
            mobjList.lbl.Text = "絞込み:"
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            gblnOutFlag = False
            gintOut処理日付 = 0 : gintOut店舗 = 0 : gintOut端末番号 = 0 : gintOut伝票番号 = 0 : gintOut区分 = 0 : gintOut連番 = 0
            ' 表示6列の後ろに 日付(数値), 店舗, 区分
            mobjList.subLoad(mcnnMate, "SELECT to_char(sdate, 'FM0000""/""00""/""00'), htno, denp, seq, tanto, n, sdate, tenpo, kubn" &
                " FROM (SELECT tenpo, kubn, htno, denp, seq, max(sdate) sdate, max(tanto) tanto, count(*) FILTER (WHERE bgyo = 0) n" &
                " FROM tnatz WHERE kaisya = @k AND tenpo = @t GROUP BY tenpo, kubn, htno, denp, seq) x" &
                " ORDER BY sdate DESC, htno, denp, seq", "k", gintInIKaisya, "t", gintIn店舗)
        End Sub

        Private Sub subChoose()
            Dim row = mobjList.Row
            If row Is Nothing Then Return
            gintOut処理日付 = CInt(row(6)) : gintOut店舗 = CInt(row(7)) : gintOut端末番号 = CInt(row(1))
            gintOut伝票番号 = CInt(row(2)) : gintOut区分 = CInt(row(8)) : gintOut連番 = CInt(row(3))
            gblnOutFlag = True
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
