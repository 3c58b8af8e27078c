' 代替部品 (stand-in): 商品マスター (SYOHN) の読込み — replaces the maker's clsSYOHN library, not the original code.

Namespace clsSYOHN
    Public Class mclsSYOHN
        ' フィールド名から 4文字の接頭辞を除くと SYOHN の列名
        Public Structure Data
            Public mintKAISYA, mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM, mstrHINBAN As String
            Public mintBUMON, mintSIIRE, mintMAKER, mintITAK, mintSIRTAX, mintSETKUB As Integer
            Public mdecDKIN, mdecDKINS, mdecUKIN, mdecUKINS, mdecZKOSU As Decimal
            Public mintCOLONO, mintSIZENO As Integer
            Public mstrCOLOR, mstrSSIZE As String
            Public mintKISETU As Integer
            Public mintKIKAKCD1, mintKIKAKCD2, mintKIKAKCD3, mintKIKAKCD4, mintKIKAKCD5, mintKIKAKCD6 As Integer
            Public mintHINKUBN1, mintHINKUBN2, mintGENKA, mintPRES, mintDELDATE As Integer
        End Structure

        Public mudtSYOHN() As Data
        Private mcnn As NpgsqlConnection

        Public Sub New(ByVal cnn As NpgsqlConnection)
            mcnn = cnn
            ReDim mudtSYOHN(0)
        End Sub

        ' mudtSYOHN(0) の会社・店舗・コードで読込み
        Public Function fnc商品_get() As Boolean
            Return fncSelect1(mcnn, "syohn WHERE kaisya=@p0 AND tenpo=@p1 AND cd=@p2", 4, mudtSYOHN(0), mudtSYOHN(0).mintKAISYA, mudtSYOHN(0).mintTENPO, mudtSYOHN(0).mlngCD)
        End Function

        Public Sub sub商品_Clear_All()
            ReDim mudtSYOHN(0)
        End Sub
    End Class
End Namespace
