' Stand-in for System.Data.OracleClient: Oracle can't be had here, so the connection, command,
' adapter and parameter hand on to PostgreSQL through Npgsql.
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Friend ReadOnly mcnn As New NpgsqlConnection()

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub
    End Class

    Public Class OracleParameter
        Public ParameterName As String
        Public Value As Object

        Public Sub New(name As String, objValue As Object)
            ParameterName = name
            Value = objValue
        End Sub
    End Class

    Public Class OracleParameterCollection
        Friend ReadOnly mcmd As NpgsqlCommand

        Friend Sub New(cmd As NpgsqlCommand)
            mcmd = cmd
        End Sub

        ''' <summary>
        ''' Copies the name and value into the Npgsql command, so changing prm.Value after Add has
        ''' no effect, unlike System.Data.OracleClient, whose collection keeps the parameter object
        ''' itself.
        ''' </summary>
        Public Function Add(prm As OracleParameter) As OracleParameter
            mcmd.Parameters.AddWithValue(prm.ParameterName, If(prm.Value, DBNull.Value))
            Return prm
        End Function
    End Class

    Public Class OracleCommand
        Friend ReadOnly mcmd As NpgsqlCommand
        Public ReadOnly Parameters As OracleParameterCollection

        Public Sub New(strSql As String, cnn As OracleConnection)
            mcmd = New NpgsqlCommand(strSql, cnn.mcnn)
            Parameters = New OracleParameterCollection(mcmd)
        End Sub


        Public Function ExecuteReader() As IDataReader
            Return mcmd.ExecuteReader()
        End Function

    End Class

    Public Class OracleDataAdapter
        Private ReadOnly mcmd As OracleCommand

        Public Sub New(cmd As OracleCommand)
            mcmd = cmd
        End Sub

        Public Function Fill(dtb As DataTable) As Integer
            Using adp As New NpgsqlDataAdapter(mcmd.mcmd)
                Return adp.Fill(dtb)
            End Using
        End Function
    End Class

End Namespace
