' 代替部品 (stand-in): セット構成マスター (SETMF) の読込み — replaces the maker's clsSETMF library, not the original code.

Namespace clsSETMF
    Public Class mclsSETMF
        Public Structure Data
            Public mlngJAN As Long
            Public mintGYO As Integer
            Public mdecKOSU, mdecDKIN, mdecDKINS, mdecUKIN, mdecUKINS As Decimal
        End Structure

        Public mintKaisya, mintTenpo As Integer
        Public mlngCd As Long
        Public mudtSETMF() As Data          ' 構成商品 (1～)
        Private mcnn As NpgsqlConnection

        Public Sub New(ByVal cnn As NpgsqlConnection)
            mcnn = cnn
            ReDim mudtSETMF(0)
        End Sub

        ' セット mlngCd の構成商品を GYO 順に読込み、件数を返す (負 = エラー)
        Public Function fncGetAll() As Integer
            Try
                Dim lst = fncSelect(Of Data)(mcnn, "setmf WHERE kaisya=@p0 AND tenpo=@p1 AND cd=@p2 ORDER BY gyo", 4, mintKaisya, mintTenpo, mlngCd)
                ReDim mudtSETMF(lst.Count)
                lst.CopyTo(mudtSETMF, 1)
                Return lst.Count
            Catch
                Return -1
            End Try
        End Function
    End Class
End Namespace
