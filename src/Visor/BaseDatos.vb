Imports System.Data.SqlClient

Namespace Visor
''' <summary>
''' Access to the accounting database (SQL Server) through SqlClient. Every call opens its own
''' connection from the connection string it is given and closes it again.
''' </summary>
Module BaseDatos

    ''' <summary>
    ''' A connection to the accounting database, as the connection dialogs keep one.
    ''' </summary>
    Public Class Conexion
    End Class

    ''' <summary>
    ''' Runs a statement (a SELECT, or an UPDATE/ALTER that returns no rows) and returns what it
    ''' read. Any error gives an empty table, never Nothing, because callers go on to .Copy and
    ''' Rows.Count. Values for new SQL come in as parameters.
    ''' </summary>
    Public Function HacerQuery(ByVal sql As String, ByVal cs As Object, ByVal ParamArray parametros() As SqlParameter) As DataTable
        Dim tabla As New DataTable
        Try
            Using cn As New SqlConnection(CStr(cs))
                Using cmd As New SqlCommand(sql, cn)
                    cmd.Parameters.AddRange(parametros)
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(tabla)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            tabla = New DataTable
        End Try
        Return tabla
    End Function

    ''' <summary>
    ''' True when a connection with this string opens.
    ''' </summary>
    Public Function ProbarConexion(ByVal cs As String) As Boolean
        Try
            Using cn As New SqlConnection(cs)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement that returns no rows.
    ''' </summary>
    Public Sub NonQuery(ByVal sql As String, ByVal cs As Object)
        Using cn As New SqlConnection(CStr(cs))
            Using cmd As New SqlCommand(sql, cn)
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Runs a query and returns the first column of its first row.
    ''' </summary>
    Public Function ExecuteEscalar(ByVal sql As String, ByVal cs As Object) As Object
        Using cn As New SqlConnection(CStr(cs))
            Using cmd As New SqlCommand(sql, cn)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

End Module
End Namespace
