''' <summary>
''' Holds one connection, opened by the constructor, so a server that can't be reached throws
''' there. ExecQuery keeps a server error's Number in NumberError instead of throwing; NumberError
''' is -1 when the server raised none.
''' </summary>
Public Class SqlDbToolsConOpen
    Private Connection As SqlConnection
    Public NumberError As Integer = -1

    Public Sub New(ByVal ConnectionString As String)
        Connection = New SqlConnection(ConnectionString)
        Connection.Open()
    End Sub

    Public Sub ExecQuery(ByVal Query As String, ByVal Parameters As SqlParameter(), ByVal CloseConnection As Boolean)
        NumberError = -1
        Try
            Using Command As New SqlCommand(Query, Connection)
                If (Parameters IsNot Nothing) Then
                    Command.Parameters.AddRange(Parameters)
                End If
                Command.ExecuteNonQuery()
            End Using
        Catch ex As SqlException
            NumberError = ex.Number
        Finally
            If (CloseConnection) Then
                Connection.Close()
            End If
        End Try
    End Sub
End Class
