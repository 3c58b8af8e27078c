' 代替部品 (stand-in): データ部品の共通処理 — helper of the stand-ins for the maker's data libraries, not the original code.

Friend Module modData
    ' SQL に値 @p0, @p1 … を付けたコマンド
    Friend Function fncCmd(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray prm() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(strSQL, cnn)
        For i = 0 To prm.Length - 1
            cmd.Parameters.AddWithValue("p" & i, prm(i))
        Next
        Return cmd
    End Function

    ' 構造体のフィールド名から接頭辞 intCut 文字を除いた列名
    Friend Function fncCols(ByVal t As Type, ByVal intCut As Integer) As String()
        Return t.GetFields().Select(Function(f) f.Name.Substring(intCut).ToLower()).ToArray()
    End Function

    ' SELECT (構造体の列) FROM strFrom の結果を構造体のリストで返す
    Friend Function fncSelect(Of T As Structure)(ByVal cnn As NpgsqlConnection, ByVal strFrom As String, ByVal intCut As Integer, ByVal ParamArray prm() As Object) As List(Of T)
        Dim lst As New List(Of T)
        Using rdr = fncCmd(cnn, "SELECT " & String.Join(",", fncCols(GetType(T), intCut)) & " FROM " & strFrom, prm).ExecuteReader()
            While rdr.Read()
                Dim o As ValueType = New T     ' Object だと VB が箱をコピーするので ValueType
                For Each f In GetType(T).GetFields()
                    Dim v = rdr(f.Name.Substring(intCut).ToLower())
                    If Not IsDBNull(v) Then f.SetValue(o, Convert.ChangeType(v, f.FieldType))
                Next
                lst.Add(DirectCast(o, T))
            End While
        End Using
        Return lst
    End Function

    ' 1 件を udt へ読込み (無い時・エラー時は False、udt はそのまま)
    Friend Function fncSelect1(Of T As Structure)(ByVal cnn As NpgsqlConnection, ByVal strFrom As String, ByVal intCut As Integer, ByRef udt As T, ByVal ParamArray prm() As Object) As Boolean
        Try
            Dim lst As List(Of T) = fncSelect(Of T)(cnn, strFrom, intCut, prm)
            If lst.Count = 0 Then Return False
            udt = lst(0)
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
