' 代替部品 (stand-in): 棚卸データ (TNATZ) の読み書き — replaces the maker's clsTNAT library, not the original code.

Namespace clsTNAT
    Public Class ClsTNAT
        Public Structure Data_Key
            Public intKAISYA, intTENPO, intKUBN, intHTNO, intDENP, intSEQ As Integer
        End Structure

        ' 明細 1行 (フィールド名から 3文字の接頭辞を除くと TNATZ の列名)
        Public Structure Data_M
            Public intLine, intMKUBN, intBGYO, intGYO, intSDATE, intSTIME, intTANA As Integer
            Public lngTANTO As Long
            Public intSIIRE, intMAKER, intBUMON As Integer
            Public lngJAN As Long
            Public intITAK, intTAXKUBN, intSIRTAX As Integer
            Public decKOSU, decDKIN, decDKINS, decUKIN, decUKINS, decDKEI, decDKEIS, decUKEI, decUKEIS As Decimal
            Public intSKUBN, intTNAERR, intchkDelete As Integer
            Public strHINBAN As String
            Public intCOLONO, intSIZENO, intKISETU As Integer
            Public intKIKAKCD1, intKIKAKCD2, intKIKAKCD3, intKIKAKCD4, intKIKAKCD5, intKIKAKCD6 As Integer
            Public intHINKUBN1, intHINKUBN2, intGENKA, intPRES, intJAN_Flag As Integer
            Public strNAME, strCOLONAME, strSIZENAME As String
        End Structure

        Public mudtKey As Data_Key
        Public mudtM() As Data_M            ' 明細 (1～)
        Public mudtMB() As Data_M           ' セット構成商品 (1～)
        Public mintM_udt_Max, mintMB_udt_Max, mintM_Raed_Max As Integer
        Public mintTNMTNO, mintKaisya As Integer
        Public mlngTANTO As Long
        Public mstrPGMID As String

        Private mcnn As NpgsqlConnection
        Private mtrnOpen As NpgsqlTransaction   ' Delete_Syori(False) で開いたままのトランザクション
        Private Const KEY5 As String = "kaisya=@p0 AND tenpo=@p1 AND kubn=@p2 AND htno=@p3 AND denp=@p4"
        Private Const KEY6 As String = KEY5 & " AND seq=@p5"

        Public Sub New(ByVal cnn As NpgsqlConnection)
            mcnn = cnn
            ReDim mudtM(0)
            ReDim mudtMB(0)
        End Sub

        ' キー値 @p0～@p5
        Private Function fncKey() As Object()
            With mudtKey
                Return New Object() {.intKAISYA, .intTENPO, .intKUBN, .intHTNO, .intDENP, .intSEQ}
            End With
        End Function

        ' 伝票数 (SEQ 違い) / 負 = エラー
        Public Function FncTNATZ_Check_SEQ() As Integer
            Try
                Return CInt(fncCmd(mcnn, "SELECT COUNT(DISTINCT seq) FROM tnatz WHERE " & KEY5, fncKey()).ExecuteScalar())
            Catch
                Return -1
            End Try
        End Function

        Public Function FncTNATZ_SEQ_Get() As Boolean
            Try
                Dim v = fncCmd(mcnn, "SELECT MIN(seq) FROM tnatz WHERE " & KEY5, fncKey()).ExecuteScalar()
                If IsDBNull(v) Then Return False
                mudtKey.intSEQ = CInt(v)
                Return True
            Catch
                Return False
            End Try
        End Function

        ' 明細 (構成商品を除く) を mudtM(1～n) へ
        Public Function FncTNATZ_DATA_Get() As Boolean
            Try
                Dim lst = fncSelect(Of Data_M)(mcnn, "tnatz WHERE " & KEY6 & " AND bgyo=0 ORDER BY line", 3, fncKey())
                If lst.Count = 0 Then Return False
                ReDim mudtM(lst.Count)
                lst.CopyTo(mudtM, 1)
                mintM_Raed_Max = lst.Count
                Return True
            Catch
                Return False
            End Try
        End Function

        Public Function FncTNATZ_Insert_Syori(Optional ByVal intSEQ As Integer = 0) As Boolean
            Return fncWrite(False, intSEQ)
        End Function

        Public Function FncTNATZ_Update_Syori() As Boolean
            Return fncWrite(True, mudtKey.intSEQ)
        End Function

        ' blnCommit = False: 確定せず、次の Insert / Update と同じトランザクションにする
        Public Function FncTNATZ_Delete_Syori(Optional ByVal blnCommit As Boolean = True) As Boolean
            Dim trn = fncBegin()
            Try
                If fncCmd(mcnn, "DELETE FROM tnatz WHERE " & KEY6, fncKey()).ExecuteNonQuery() = 0 Then Return fncRollback(trn)
                If blnCommit Then trn.Commit() Else mtrnOpen = trn
                Return True
            Catch
                Return fncRollback(trn)
            End Try
        End Function

        Private Function fncBegin() As NpgsqlTransaction
            fncBegin = If(mtrnOpen, mcnn.BeginTransaction())
            mtrnOpen = Nothing
        End Function

        Private Function fncRollback(ByVal trn As NpgsqlTransaction) As Boolean
            Try
                trn.Rollback()
            Catch
            End Try
            Return False
        End Function

        ' 明細と構成商品の書込み (blnDel: 先に伝票を削除, intSEQ <= 0: 新しい SEQ)
        Private Function fncWrite(ByVal blnDel As Boolean, ByVal intSEQ As Integer) As Boolean
            Dim trn = fncBegin()
            Dim udtKey = mudtKey
            Try
                If blnDel Then fncCmd(mcnn, "DELETE FROM tnatz WHERE " & KEY6, fncKey()).ExecuteNonQuery()
                If intSEQ <= 0 Then intSEQ = CInt(fncCmd(mcnn, "SELECT COALESCE(MAX(seq), 0) + 1 FROM tnatz WHERE " & KEY5, fncKey()).ExecuteScalar())
                mudtKey.intSEQ = intSEQ
                For i = 1 To mintM_udt_Max
                    If mudtM(i).intchkDelete = 0 Then subInsert(mudtM(i))
                Next
                For i = 1 To mintMB_udt_Max
                    subInsert(mudtMB(i))
                Next
                trn.Commit()
                Return True
            Catch
                mudtKey = udtKey
                Return fncRollback(trn)
            End Try
        End Function

        Private Sub subInsert(ByVal udt As Data_M)
            Dim strCols() = fncCols(GetType(Data_M), 3)
            Dim prm = fncKey().Concat(New Object() {mintTNMTNO, mlngTANTO, If(mstrPGMID, "")}).ToArray()
            Dim cmd = fncCmd(mcnn, "INSERT INTO tnatz (kaisya,tenpo,kubn,htno,denp,seq,tnmtno,updtanto,pgmid," & String.Join(",", strCols) &
                               ") VALUES (@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@" & String.Join(",@", strCols) & ")", prm)
            Dim o As Object = udt
            For Each f In GetType(Data_M).GetFields()
                cmd.Parameters.AddWithValue(f.Name.Substring(3).ToLower(), If(f.GetValue(o), ""))
            Next
            cmd.ExecuteNonQuery()
        End Sub
    End Class
End Namespace
