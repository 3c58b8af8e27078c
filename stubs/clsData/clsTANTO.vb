' 代替部品 (stand-in): 担当者マスター (TANTO) の読込み — replaces the maker's clsTANTO library, not the original code.

Namespace clsTANTO
    Public Class mclsTANTO
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintLevel, mintPassWord As Integer
        Private mcnn As NpgsqlConnection

        Public Sub New(ByVal cnn As NpgsqlConnection)
            mcnn = cnn
        End Sub

        ' 担当者の名前・レベル・パスワード (無ければ False、出力はクリア)
        Public Function fncTANTO_Check() As Boolean
            mstrTANTO_Name = "" : mintLevel = 0 : mintPassWord = 0
            Try
                Using rdr = fncCmd(mcnn, "SELECT nm, level, password FROM tanto WHERE kaisya=@p0 AND cd=@p1", mintKAISYA, mlngCD).ExecuteReader()
                    If Not rdr.Read() Then Return False
                    mstrTANTO_Name = rdr.GetString(0) : mintLevel = rdr.GetInt32(1) : mintPassWord = rdr.GetInt32(2)
                    Return True
                End Using
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
