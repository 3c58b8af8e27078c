''' <summary>
''' マスター表 (店舗・担当者・部門・その他名称) の読込。表は列 CD, NM をコード順に持つ。
''' </summary>
Module modYA0703MF_Get

    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        ' Each call reissues the query and replaces the shared table, so fncGetNM_MyTable sees the
        ' new rows from then on.
        gdtbTENPO = fncGetTable("SELECT cd, nm FROM tenpo WHERE kaisya = @p0 ORDER BY cd", gintIni会社)
        subSetCombo(cbo, gdtbTENPO)
    End Sub

    Public Sub subMF_Index_Get_Tanto(ByVal cbo As ComboBox)
        gdtbTANTO = fncGetTable("SELECT cd, nm FROM tanto WHERE kaisya = @p0 ORDER BY cd", gintIni会社)
        subSetCombo(cbo, gdtbTANTO)
    End Sub

    Public Sub subMF_Index_Get_Bumon(ByVal cbo As ComboBox)
        gdtbBUMON = fncGetTable("SELECT cd, nm FROM bumon WHERE kaisya = @p0 ORDER BY cd", gintIni会社)
        subSetCombo(cbo, gdtbBUMON)
    End Sub

    ' その他名称 (区分 6 サイズ, 8 カラー)
    Public Sub subMF_Index_Get_その他名(ByRef dtb As DataTable, ByVal intKUBN As Integer, ByVal cbo As ComboBox)
        ' dtb is ByRef, so the caller receives the new table. A Nothing cbo only fills the table,
        ' which is how fncGetSIZE_NM uses it.
        dtb = fncGetTable("SELECT cd, nm FROM sonota WHERE kaisya = @p0 AND kubn = @p1 ORDER BY cd", gintIni会社, intKUBN)
        subSetCombo(cbo, dtb)
    End Sub

    Private Function fncGetTable(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            For i As Integer = 0 To objPrm.Length - 1
                cmd.Parameters.AddWithValue("p" & i, objPrm(i))
            Next
            Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                da.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function

    ' コンボには表の行順に「コード 名称」を並べる (SelectedIndex = 表の行)
    Private Sub subSetCombo(ByVal cbo As ComboBox, ByVal dtb As DataTable)
        If cbo Is Nothing Then Exit Sub
        cbo.Items.Clear()
        For Each row As DataRow In dtb.Rows
            ' The query returns lowercase cd and nm, but DataRow lookup falls back to a
            ' case-insensitive match, so "CD" and "NM" work. {0,5} right-aligns the code: 12 and
            ' 本店 give "   12 本店".
            cbo.Items.Add(String.Format("{0,5} {1}", row("CD"), row("NM")))
        Next
    End Sub

End Module
