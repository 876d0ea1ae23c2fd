Imports System.Data.SqlClient

''' <summary>
''' Runs SQL on the SQL Server database that ConectionString names.
''' </summary>
Public Class AcessoDados
    Public Property ConectionString As String

    ''' <summary>
    ''' Fills a table from a SELECT. SQL errors reach the caller.
    ''' </summary>
    Public Function DataTable_Get(ByVal sSql As String) As DataTable
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sSql, ConectionString)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Runs a statement.
    ''' </summary>
    Public Function ExecutaSql(ByVal sSql As String) As Boolean
        Using cn As New SqlConnection(ConectionString), cmd As New SqlCommand(sSql, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Saves the table's added and changed rows through the SELECT that filled it.
    ''' </summary>
    Public Function DataTable_Set(ByVal dt As DataTable, ByVal sSql As String) As Boolean
        Using da As New SqlDataAdapter(sSql, ConectionString), cb As New SqlCommandBuilder(da)
            da.Update(dt)
        End Using
        Return True
    End Function
End Class
