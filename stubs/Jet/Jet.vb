' Stand-in do provedor Jet (Microsoft.Jet.OLEDB.4.0) e do ADOX, que não existem no Mono:
' as classes abaixo têm os nomes das do .NET e só os membros que o PacotinhoScripts chama,
' e entregam o SQL do projeto ao SQLite por meio de Mono.Data.Sqlite.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private banco As SqliteConnection
        Friend ReadOnly leitores As New List(Of OleDbDataReader)

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                If banco Is Nothing Then Return ConnectionState.Closed
                Return banco.State
            End Get
        End Property

        ' Como o Jet, falha se o arquivo não existe; o caminho vem com separadores "\".
        Public Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("A conexão já está aberta.")
            Dim b As New SqliteConnectionStringBuilder()
            b.DataSource = ArquivoDe(ConnectionString)
            b.FailIfMissing = True
            banco = New SqliteConnection(b.ConnectionString)
            banco.Open()
        End Sub

        ' Fecha também os leitores abertos, que o código nem sempre fecha.
        Public Sub Close()
            For Each leitor As OleDbDataReader In leitores.ToArray()
                leitor.Close()
            Next
            If banco IsNot Nothing Then banco.Close()
            banco = Nothing
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(String.Empty, Me)
        End Function

        Friend Function NovoComando(ByVal sql As String, ByVal valores As List(Of Object)) As SqliteCommand
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("A conexão não está aberta.")
            Dim cmd As SqliteCommand = banco.CreateCommand()
            cmd.CommandText = sql
            ' Os "?" são ligados na ordem em que os valores foram acrescentados, como no OleDb.
            For Each valor As Object In valores
                cmd.Parameters.Add(New SqliteParameter() With {.Value = valor})
            Next
            Return cmd
        End Function

        Friend Shared Function ArquivoDe(ByVal conexao As String) As String
            Dim b As New Common.DbConnectionStringBuilder()
            b.ConnectionString = conexao
            Return CStr(b("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly valores As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            valores.Add(value)
        End Sub

        Public Sub Clear()
            valores.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly conexao As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            conexao = connection
        End Sub

        ' O Jet aceita várias colunas num só ALTER TABLE ... ADD COLUMN; o SQLite, uma por vez.
        Public Function ExecuteNonQuery() As Integer
            Dim total As Integer = 0
            Dim m As Match = Regex.Match(CommandText, "^\s*(ALTER\s+TABLE\s+\S+\s+ADD(?:\s+COLUMN)?)\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim comandos As New List(Of String)
            If m.Success Then
                For Each coluna As String In Regex.Split(m.Groups(2).Value, ",(?![^(]*\))")
                    comandos.Add(m.Groups(1).Value & " " & coluna.Trim())
                Next
            Else
                comandos.Add(CommandText)
            End If
            For Each sql As String In comandos
                Using cmd As SqliteCommand = conexao.NovoComando(sql, Parameters.valores)
                    total += cmd.ExecuteNonQuery()
                End Using
            Next
            Return total
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = conexao.NovoComando(CommandText, Parameters.valores)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(conexao, conexao.NovoComando(CommandText, Parameters.valores))
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly conexao As OleDbConnection
        Private ReadOnly comando As SqliteCommand
        Private ReadOnly leitor As SqliteDataReader

        Friend Sub New(ByVal conn As OleDbConnection, ByVal cmd As SqliteCommand)
            conexao = conn
            comando = cmd
            leitor = cmd.ExecuteReader()
            conexao.leitores.Add(Me)
        End Sub

        Public Function Read() As Boolean
            Return leitor.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return leitor.GetValue(ordinal)
            End Get
        End Property

        Public Sub Close()
            leitor.Close()
            comando.Dispose()
            conexao.leitores.Remove(Me)
        End Sub
    End Class

End Namespace

Namespace Global.ADOX

    Public Class Catalog
        ' Cria o arquivo do banco novo e vazio indicado em Data Source; falha se ele já existe.
        Public Sub Create(ByVal ConnectString As String)
            Dim arquivo As String = Global.System.Data.OleDb.OleDbConnection.ArquivoDe(ConnectString)
            If IO.File.Exists(arquivo) Then Throw New InvalidOperationException("O banco de dados já existe: " & arquivo)
            SqliteConnection.CreateFile(arquivo)
        End Sub
    End Class

End Namespace
