''' <summary>
''' 画面設定 (Shift+F5): キー項目 7 つ (gudt項目Data 2～8) の名称・表示Level・初期化・Tab順・TabStop・
''' Focus・初期値・メモ1 (ガイド)・メモ2 を編集する。OK で書き戻して Yes、キャンセルは No で何も変えない。
''' </summary>
Public Class frmYA0703_設定

    ''' <summary>
    ''' Columns are added in the same order that btnOK_Click reads back by index 0 to 8, so the two
    ''' lists must change together.
    ''' </summary>
    Private Sub frmYA0703_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Each strCol As String In New String() {"名称", "表示", "初期化", "Tab順", "TabStop", "Focus", "初期値", "メモ1", "メモ2"}
            dgv項目.Columns.Add(strCol, strCol)
        Next
        ' Column 0 is 名称, 7 is メモ1, and 1 to 5 are the numeric settings 表示 through Focus.
        dgv項目.Columns(0).Width = 130
        dgv項目.Columns(7).Width = 330
        For i As Integer = 1 To 5
            dgv項目.Columns(i).Width = 56
        Next
        ' Rows go in KeyCtrl order, so grid row r holds gudt項目Data(r + 2): row 0 is 店舗 (2) and row
        ' 6 is 伝票番号 (8).
        For i As Integer = KeyCtrl.店舗 To KeyCtrl.伝票番号
            With gudt項目Data(i)
                dgv項目.Rows.Add(.strName, .intLevel, .intInit, .intIndex, .intTabStop, .intFocus, .strNewSet, .strMemo1, .strMemo2)
            End With
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' EndEdit commits a cell still in edit mode; without it the last typed value would be
        ' missing from Value.
        dgv項目.EndEdit()
        For i As Integer = KeyCtrl.店舗 To KeyCtrl.伝票番号
            Dim c As DataGridViewCellCollection = dgv項目.Rows(i - KeyCtrl.店舗).Cells
            With gudt項目Data(i)
                .strName = c(0).Value & ""
                ' Appending "" turns an empty (Nothing) cell into text, and fncCheck_CInt gives 0
                ' for empty or non-numeric text, so "abc" stores 0.
                .intLevel = fncCheck_CInt(c(1).Value & "")
                .intInit = fncCheck_CInt(c(2).Value & "")
                .intIndex = fncCheck_CInt(c(3).Value & "")
                .intTabStop = fncCheck_CInt(c(4).Value & "")
                .intFocus = fncCheck_CInt(c(5).Value & "")
                .strNewSet = c(6).Value & ""
                .strMemo1 = c(7).Value & ""
                .strMemo2 = c(8).Value & ""
            End With
        Next
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

End Class
