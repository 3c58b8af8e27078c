' 代替部品 (stand-in): マスター検索画面 — replaces the maker's master search dialog, not the original code.
Namespace FrmMs_Get
    ' マスター (3 = 店舗, 14 = 担当者) のコードと名称を一覧し、1件選ぶ
    Public Class frmMs_Get
        Inherits Form
        Public mintInMaster, mintInKaisya As Integer
        Public mblnInCond1_Flag, mblnInCond2_Flag As Boolean
        Public mstrInCond1_Name, mstrInCond2_Name As String
        Public mlngInCond1_From, mlngInCond1_To, mlngInCond2_From, mlngInCond2_To As Long
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""
        Private mcnn As Npgsql.NpgsqlConnection
        Private mobjList As clsListPart

        Public Sub New(ByVal cnn As Npgsql.NpgsqlConnection)
            mcnn = cnn
            mobjList = New clsListPart(Me, "マスター検索", "コード:100,名称:250", AddressOf subChoose)
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Visible Then Return
            mblnOutFlag = False : mlngOutCD = 0 : mstrOutNM = ""
            Dim strCond = ""
            If mblnInCond1_Flag Then strCond &= mstrInCond1_Name & mlngInCond1_From & "～" & mlngInCond1_To & "  "
            If mblnInCond2_Flag Then strCond &= mstrInCond2_Name & mlngInCond2_From & "～" & mlngInCond2_To & "  "
            mobjList.lbl.Text = strCond & "絞込み:"
            ' テーブル名は固定の2つから選ぶ (値はパラメータ)
            Dim strTbl = If(mintInMaster = 3, "tenpo", If(mintInMaster = 14, "tanto", ""))
            mobjList.subLoad(mcnn, If(strTbl = "", "SELECT 0::bigint, ''::text WHERE false",
                "SELECT cd, nm FROM " & strTbl & " WHERE kaisya = @k AND (NOT @f1 OR cd BETWEEN @a1 AND @b1)" &
                " AND (NOT @f2 OR cd BETWEEN @a2 AND @b2) ORDER BY cd"),
                "k", mintInKaisya, "f1", mblnInCond1_Flag, "a1", mlngInCond1_From, "b1", mlngInCond1_To,
                "f2", mblnInCond2_Flag, "a2", mlngInCond2_From, "b2", mlngInCond2_To)
        End Sub

        Private Sub subChoose()
            Dim row = mobjList.Row
            If row Is Nothing Then Return
            mblnOutFlag = True : mlngOutCD = CLng(row(0)) : mstrOutNM = row(1).ToString
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
