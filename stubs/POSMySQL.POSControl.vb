' Stand-in for the vendor's POSMySQL assembly: CDBUtil, the database helper the callers pass beside the connection.
' It holds only the members that POSPrintJobOrder calls.

Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Runs SQL on the caller's connection. Values go in as parameters @p0, @p1, ... in the order
    ''' they are given.
    ''' </summary>
    Public Class CDBUtil

        Private Shared Function NewCommand(ByVal sql As String, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ByVal parameterValues() As Object) As MySqlCommand
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim command As New MySqlCommand(sql, conn, transaction)
            For i As Integer = 0 To parameterValues.Length - 1
                command.Parameters.AddWithValue("@p" & i, If(parameterValues(i), DBNull.Value))
            Next
            Return command
        End Function

        Public Function List(ByVal sql As String, ByVal conn As MySqlConnection, ParamArray parameterValues() As Object) As DataTable
            Dim result As New DataTable
            Using command As MySqlCommand = NewCommand(sql, conn, Nothing, parameterValues)
                Using adapter As New MySqlDataAdapter(command)
                    adapter.Fill(result)
                End Using
            End Using
            Return result
        End Function

        Public Function Execute(ByVal sql As String, ByVal conn As MySqlConnection, ParamArray parameterValues() As Object) As Integer
            Return ExecuteInTransaction(sql, conn, Nothing, parameterValues)
        End Function

        Public Function ExecuteInTransaction(ByVal sql As String, ByVal conn As MySqlConnection, ByVal transaction As MySqlTransaction, ParamArray parameterValues() As Object) As Integer
            Using command As MySqlCommand = NewCommand(sql, conn, transaction, parameterValues)
                Return command.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
