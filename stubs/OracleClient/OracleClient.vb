' Stand-in for the Oracle client (System.Data.OracleClient). The database server is a host that is
' not rebuilt: these classes hand every call on to Npgsql and the machine's PostgreSQL. The Oracle
' statement that PostgreSQL lacks, ALTER INDEX x REBUILD, becomes REINDEX INDEX x; index hints are
' comments and pass as they are.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace System.Data.OracleClient

    Public NotInheritable Class OracleConnection
        Implements IDisposable

        Friend mcnn As NpgsqlConnection
        Private mstrConnectionString As String = ""

        ''' <summary>Oracle form "Data Source=host[:port]/database;User Id=u;Password=p".</summary>
        Public Property ConnectionString As String
            Get
                Return mstrConnectionString
            End Get
            Set(value As String)
                mstrConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnn Is Nothing Then Return ConnectionState.Closed
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            Dim b As New NpgsqlConnectionStringBuilder
            For Each part As String In mstrConnectionString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length < 2 Then Continue For
                Dim v As String = kv(1).Trim
                Select Case kv(0).Trim.ToUpperInvariant.Replace(" ", "")
                    Case "DATASOURCE"
                        Dim m As Match = Regex.Match(v, "^([^:/]+)(?::(\d+))?(?:/(.+))?$")
                        b.Host = m.Groups(1).Value
                        If m.Groups(2).Success Then b.Port = CInt(m.Groups(2).Value)
                        If m.Groups(3).Success Then b.Database = m.Groups(3).Value
                    Case "USERID" : b.Username = v
                    Case "PASSWORD" : b.Password = v
                End Select
            Next
            mcnn = New NpgsqlConnection(b.ConnectionString)
            mcnn.Open()
        End Sub

        Public Sub Close()
            If mcnn IsNot Nothing Then mcnn.Close()
        End Sub

        ''' <summary>
        ''' Calling this before Open makes the stub fail with a null reference, whereas the real
        ''' OracleConnection rejects a closed connection with InvalidOperationException.
        ''' </summary>
        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public NotInheritable Class OracleTransaction
        Friend mtrn As NpgsqlTransaction

        Friend Sub New(ByVal trn As NpgsqlTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

    Public NotInheritable Class OracleCommand
        Implements IDisposable

        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        ''' <summary>Named parameters, written :name in the statement as Oracle does.</summary>
        Public ReadOnly Property Parameters As New Dictionary(Of String, Object)

        Public Sub New()
        End Sub

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        Private Function Build() As NpgsqlCommand
            Dim sql As String = Regex.Replace(CommandText, "^\s*ALTER\s+INDEX\s+(\w+)\s+REBUILD\s*$", "REINDEX INDEX $1", RegexOptions.IgnoreCase)
            Dim cmd As New NpgsqlCommand(sql, Connection.mcnn)
            If Transaction IsNot Nothing Then cmd.Transaction = Transaction.mtrn
            For Each p As KeyValuePair(Of String, Object) In Parameters
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As NpgsqlCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As NpgsqlCommand = Build()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(Build().ExecuteReader())
        End Function

        ''' <summary>
        ''' This Dispose is empty in the stub, so disposing the command has no effect. Each Execute
        ''' method builds its own NpgsqlCommand anyway.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class OracleDataReader
        Implements IDisposable

        Private mrdr As NpgsqlDataReader

        Friend Sub New(ByVal rdr As NpgsqlDataReader)
            mrdr = rdr
        End Sub

        Public Function Read() As Boolean
            Return mrdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mrdr(name)
            End Get
        End Property

        ''' <summary>Loads the rows into a DataTable, as a DataAdapter would.</summary>
        Public Sub Fill(ByVal dtb As DataTable)
            ' The real OracleDataReader has no Fill member. The stub adds it and loads the
            ' reader's remaining rows through DataTable.Load.
            dtb.Load(mrdr)
        End Sub

        Public Sub Close()
            mrdr.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
