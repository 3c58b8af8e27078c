' 代替部品 (stand-in): cntHeadPanel — replaces the maker's header panel control, not the original code.
Namespace cntHaedPanel
    ' 0 タイトル, 1 プログラム名, 2 バージョン, 3/4 店舗, 5/6 端末, 7/8 担当者, 9 担当者名 + 日付
    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(9) As String
        Private mlbl(10) As Label   ' 10 = 日付

        Public Sub New()
            ' x, y, 幅 (左下は画面の処理区分ラベルが重なるので空ける)
            Dim r(,) As Integer = {{8, 8, 560}, {580, 10, 270}, {580, 34, 270}, {270, 68, 90}, {360, 68, 60},
                                   {430, 68, 90}, {520, 68, 60}, {590, 68, 70}, {660, 68, 70}, {740, 68, 268}, {860, 10, 148}}
            Size = New Size(1013, 96)
            For i As Integer = 0 To 10
                mlbl(i) = New Label With {.Location = New Point(r(i, 0), r(i, 1)), .Size = New Size(r(i, 2), If(i = 0, 40, 22)),
                    .Font = New Font("ＭＳ ゴシック", If(i = 0, 20.25F, 11.25F), If(i = 0, FontStyle.Bold, FontStyle.Regular)),
                    .TextAlign = If(i = 3 OrElse i = 5 OrElse i = 7, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)}
                Controls.Add(mlbl(i))
            Next
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 9
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 9
                mlbl(i).Text = mcntHP_NAME(i)
            Next
            mlbl(10).Text = Today.ToString("yyyy'/'MM'/'dd")
            Refresh()
        End Sub
    End Class
End Namespace
