' 代替部品 (stand-in): 部門マスター (BUMON) の読込み — replaces the maker's clsBUMON library, not the original code.

Namespace clsBUMON
    Public Class mclsBUMON
        Public Structure Data
            Public mintKAISYA, mintCD As Integer
            Public mstrNM As String
            Public mintSIRTAX, mintSIZEKUBN As Integer
        End Structure

        Public mudtBUMON() As Data
        Private mcnn As NpgsqlConnection

        Public Sub New(ByVal cnn As NpgsqlConnection)
            mcnn = cnn
            ReDim mudtBUMON(0)
        End Sub

        ' mudtBUMON(0) の会社・コードで読込み
        Public Function fnc部門_get() As Boolean
            Return fncSelect1(mcnn, "bumon WHERE kaisya=@p0 AND cd=@p1", 4, mudtBUMON(0), mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
        End Function
    End Class
End Namespace
