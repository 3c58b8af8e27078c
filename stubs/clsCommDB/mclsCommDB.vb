' 代替部品 (stand-in): 共通DB部品 clsCommDB の代わり。作り直した小さな実装で、元の部品のコードではありません。
' 共通設定ファイル INI\共通設定.xml を読み書きし、PostgreSQL への接続 mcnnMate を開きます。
Imports Npgsql

Namespace clsCommDB

    ' 共通設定ファイルの内容 (要素名 = フィールド名)
    Public Class XmlData共通
        Public XmlDB_Server As String
        Public XmlDB_Port As String
        Public XmlDB_Name As String
        Public XmlDB_User As String
        Public XmlDB_PassWord As String
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml端末 As String
        Public Xml担当者 As String
        Public Xml担当Level As String
        Public XmlCSV_WRITE_PATHLast As String
        Public Xml処理店舗 As String
        Public Xml伝票変更Pass As String
        Public Xml伝票削除Pass As String
        Public Xml実行chk As String
        Public Xml下代表示 As String
        Public XmlSYS_TYPE As String
        Public XmlPassWord As String
    End Class

    Public Class mclsCommDB
        Public mcnnMate As NpgsqlConnection
        Public Xml初期設定 As XmlData共通
        Public mstrPGMID As String = ""
        Public gintSYS_TYPE As Integer
        Public mintTnatzSEQ_999 As Integer

        ' 共通設定ファイルの場所 (この部品と同じフォルダの INI)
        Private Shared ReadOnly mstrXmlFile As String = IO.Path.Combine( _
            IO.Path.GetDirectoryName(GetType(mclsCommDB).Assembly.Location), "INI", "共通設定.xml")

        ' 設定を読み込み、DBへ接続する。接続できない時は mcnnMate を閉じたまま残す (呼び出し側が開いてエラーを報告)
        Public Sub New()
            Xml初期設定 = fncXml読込()
            gintSYS_TYPE = CInt(Val(Xml初期設定.XmlSYS_TYPE))
            With Xml初期設定
                Dim csb As New NpgsqlConnectionStringBuilder()
                csb.Host = .XmlDB_Server
                csb.Port = CInt(Val(.XmlDB_Port))
                csb.Database = .XmlDB_Name
                csb.Username = .XmlDB_User
                csb.Password = .XmlDB_PassWord
                mcnnMate = New NpgsqlConnection(csb.ConnectionString)
            End With
            Try
                mcnnMate.Open()
            Catch ex As Exception
                psbログ出力("DB接続エラー " & ex.Message)
            End Try
        End Sub

        ' 共通設定ファイルの読込
        Public Shared Function fncXml読込() As XmlData共通
            Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(XmlData共通))
            Using sr As New IO.StreamReader(mstrXmlFile, Text.Encoding.UTF8)
                Return CType(objSerializer.Deserialize(sr), XmlData共通)
            End Using
        End Function

        ' 終了処理: 共通設定ファイルへ書き戻す
        Public Sub psb共通終了()
            Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(XmlData共通))
            Using sw As New IO.StreamWriter(mstrXmlFile, False, Text.Encoding.UTF8)
                objSerializer.Serialize(sw, Xml初期設定)
            End Using
            psbログ出力("終了")
        End Sub

        ' ログ出力: LOG\プログラムID_yyyyMMdd.log へ1行追加
        Public Sub psbログ出力(ByVal strText As String)
            Dim strDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(mstrXmlFile), "..", "LOG")
            IO.Directory.CreateDirectory(strDir)
            IO.File.AppendAllText(IO.Path.Combine(strDir, mstrPGMID & "_" & Format(Now, "yyyyMMdd") & ".log"), _
                                  Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & vbNewLine)
        End Sub

        ' 棚卸伝票番号の採番 (1～99999999 を循環)。結果は mintTnatzSEQ_999
        Public Function pfcGetTnatzSEQ_999() As Boolean
            Dim strSQL As String = "UPDATE saiban SET no = CASE WHEN no >= 99999999 THEN 1 ELSE no + 1 END" & _
                                   " WHERE kaisya = @kaisya AND key = 'TNATZ' RETURNING no"
            Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", CInt(Val(Xml初期設定.Xml会社)))
                Dim obj As Object = cmd.ExecuteScalar()
                If obj Is Nothing Then Return False
                mintTnatzSEQ_999 = CInt(obj)
            End Using
            Return True
        End Function

    End Class

End Namespace
