Imports System.Configuration
Imports System.Data.Common

Namespace LordaVex.DAL.OLEDB

    ''' <summary>
    ''' Runs one statement on a connection of its own (web.config: ConnProvider, ConnStr). Positional "?"
    ''' placeholders take the values in order.
    ''' </summary>
    Public Module LigacaoFastOLEDB

        Friend Function NovoComando(ByVal strSql As String, ByVal valores() As Object) As DbCommand
            Dim ligacao As DbConnection = FabricaDados().CreateConnection()
            ligacao.ConnectionString = ConfigurationManager.AppSettings("ConnStr")
            Dim comando As DbCommand = ligacao.CreateCommand()
            comando.CommandText = strSql
            For Each valor As Object In valores
                Dim parametro As DbParameter = comando.CreateParameter()
                parametro.Value = If(valor, DBNull.Value)
                comando.Parameters.Add(parametro)
            Next
            Return comando
        End Function

        Friend Function FabricaDados() As DbProviderFactory
            Return DbProviderFactories.GetFactory(ConfigurationManager.AppSettings("ConnProvider"))
        End Function

        ''' <summary>The rows of a SELECT, disconnected (an empty table when there are none).</summary>
        Public Function FastExecReader(ByVal strSql As String, ByVal ParamArray valores() As Object) As DataTable
            Dim tabela As New DataTable
            Using adaptador As DbDataAdapter = FabricaDados().CreateDataAdapter()
                adaptador.SelectCommand = NovoComando(strSql, valores)
                Using adaptador.SelectCommand.Connection
                    adaptador.Fill(tabela)
                End Using
            End Using
            Return tabela
        End Function

        ''' <summary>First column of the first row: Nothing when there is no row, DBNull when it is NULL.</summary>
        Public Function FastExecScalar(ByVal strSql As String, ByVal ParamArray valores() As Object) As Object
            Using comando As DbCommand = NovoComando(strSql, valores), ligacao As DbConnection = comando.Connection
                ligacao.Open()
                Return comando.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' Rows affected. A statement the database refuses gives -1 instead of an error: pages run DDL and
        ''' seeding inserts on every load that are meant to fail once the objects or rows exist.
        ''' </summary>
        Public Function FastExecNonQuery(ByVal strSql As String, ByVal ParamArray valores() As Object) As Integer
            Using comando As DbCommand = NovoComando(strSql, valores), ligacao As DbConnection = comando.Connection
                Try
                    ligacao.Open()
                    Return comando.ExecuteNonQuery()
                Catch ex As DbException
                    Return -1
                End Try
            End Using
        End Function

    End Module

    ''' <summary>A data adapter whose SelectCommand is ready on a connection; the caller sets CommandText and fills.</summary>
    Public Class LigacaoOLEDB
        Public ReadOnly Property DataAdapter As DbDataAdapter

        Public Sub New()
            DataAdapter = FabricaDados().CreateDataAdapter()
            DataAdapter.SelectCommand = NovoComando("", New Object() {})
        End Sub
    End Class

End Namespace

Namespace LordaVex.DAL

    ''' <summary>Menu options of the rights table. Movimentos checks 95 and 63; the annual report is the next
    ''' option (96) and keeps the same lookup tables and filters (63).</summary>
    Public Enum TabelaPermissoes As Integer
        Menu_TabelasAuxiliaresRelatorios = 63
        MenuRelatorioAnual = 96
    End Enum

End Namespace
