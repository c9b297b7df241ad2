' 代替(stand-in): Oracle.DataAccess.Client の代わり。Oracle のクライアントとサーバーはここでは入手できないため、
' このプロジェクトが呼ぶメンバーだけを Npgsql に渡し、127.0.0.1 の PostgreSQL を Oracle サーバーの代わりにする。
' 接続文字列は Npgsql の書式(Host=...;Database=...)。DUAL は stubs/DUAL.sql のビューで補う。
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Friend mcnnNpgsql As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnnNpgsql.ConnectionString
            End Get
            Set(value As String)
                mcnnNpgsql.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnnNpgsql.State
            End Get
        End Property

        Public Sub Open()
            mcnnNpgsql.Open()
        End Sub

        Public Sub Close()
            mcnnNpgsql.Close()
        End Sub
    End Class

    Public Class OracleCommand
        Private mcmdNpgsql As New NpgsqlCommand
        Public ReadOnly Parameters As New OracleParameterCollection(mcmdNpgsql)

        Public Sub New(strSQL As String, cnn As OracleConnection)
            mcmdNpgsql.CommandText = strSQL
            mcmdNpgsql.Connection = cnn.mcnnNpgsql
        End Sub

        Public Function ExecuteScalar() As Object
            Return mcmdNpgsql.ExecuteScalar()
        End Function
    End Class

    Public Class OracleParameterCollection
        Private mcmdNpgsql As NpgsqlCommand

        Friend Sub New(cmd As NpgsqlCommand)
            mcmdNpgsql = cmd
        End Sub

        Public Sub Add(strName As String, objValue As Object)
            ' Binds parameters by name through Npgsql, whereas ODP.NET's OracleCommand binds by
            ' position unless BindByName is set.
            mcmdNpgsql.Parameters.AddWithValue(strName, objValue)
        End Sub
    End Class

End Namespace
