' 代替部品 (stand-in): 商品検索画面 — replaces the maker's product search dialog, not the original code.
Namespace FrmSyohn_Select
    ' 会社・店舗の商品を一覧し、1件 (複数選択時はチェックした順に複数) 選ぶ
    Public Class frmSyohn_Select
        Inherits Form
        Public mintInKaisya, mintInTenpo As Integer
        Public mblnInColorNameType, mblnInSizeNameType As Boolean  ' True: 商品のカラー/サイズ名, False: その他名称 (8/6)
        Public mbln初期表示, mblnMultiSelect As Boolean
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mlstOutCD As New List(Of Long)
        Private mcnn As Npgsql.NpgsqlConnection
        Private mobjList As clsListPart

        Public Sub New(ByVal cnn As Npgsql.NpgsqlConnection)
            mcnn = cnn
            mobjList = New clsListPart(Me, "商品検索", "コード:120,商品名:160,品番:80,カラー:70,サイズ:50,売価:-70", AddressOf subChoose)
            mobjList.lbl.Text = "絞込み:"
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            mblnOutFlag = False : mlngOutCD = 0 : mlstOutCD = New List(Of Long)
            mobjList.lv.CheckBoxes = mblnMultiSelect
            mobjList.subLoad(mcnn, "SELECT s.cd, s.nm, s.hinban, CASE WHEN @cn THEN s.color ELSE coalesce(c.nm, '') END," &
                " CASE WHEN @sn THEN s.ssize ELSE coalesce(z.nm, '') END, round(s.ukin)::bigint FROM syohn s" &
                " LEFT JOIN sonota c ON c.kaisya = s.kaisya AND c.kubn = 8 AND c.cd = s.colono" &
                " LEFT JOIN sonota z ON z.kaisya = s.kaisya AND z.kubn = 6 AND z.cd = s.sizeno" &
                " WHERE s.kaisya = @k AND s.tenpo = @t ORDER BY s.cd",
                "cn", mblnInColorNameType, "sn", mblnInSizeNameType, "k", mintInKaisya, "t", mintInTenpo)
        End Sub

        ' 複数選択時はチェックした行 (無ければ選択行)
        Private Sub subChoose()
            If mblnMultiSelect AndAlso mobjList.lstChk.Count > 0 Then
                mlstOutCD.AddRange(mobjList.lstChk)
            ElseIf mobjList.Row IsNot Nothing Then
                mlstOutCD.Add(CLng(mobjList.Row(0)))
            Else
                Return
            End If
            mblnOutFlag = True : mlngOutCD = mlstOutCD(0)
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
