''' <summary>
''' Runs SQL text over one stored connection string through SqlDbToolsConOpen. It reports failure
''' both as a Boolean return and through the public CheckError flag. A NumberError of -1 after
''' ExecQuery counts as success; any other value, or an exception, counts as failure.
''' </summary>
Public Class UpdateTables
    Private ConnectionString As String
    ''' <summary>
    ''' Reset to False at the start of RunQuery and DeletAllScript, so it reflects only the most
    ''' recent call.
    ''' </summary>
    Public CheckError As Boolean = False

    Public Sub New(ByVal ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub

#Region "CheckVersion"
    Public Structure ColumnList
        Public Const _01_OldVersNumber As String = "OldVersNumber"
        Public Const _02_OldVer As String = "OldVer"
        Public Const _03_NewVer As String = "NewVer"
        Public Const _04_StrValue As String = "StrValue"
        Public Const _05_NewVersString As String = "NewVersString"
    End Structure

    ''' <summary>
    ''' True only when GetListUpdate returns a table with at least one row. Nothing, an empty table
    ''' or an exception gives False, and Using disposes the table either way.
    ''' </summary>
    Public Function CheckVersion() As Boolean
        Try
            Using TblAutoUpdateDB = GetListUpdate()
                If (TblAutoUpdateDB Is Nothing) Then
                    Return False
                End If

                If (TblAutoUpdateDB.Rows.Count > 0) Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetListUpdate() As DataTable
        Return Nothing
    End Function

    Public Function RunQuery(ByVal Query As String) As Boolean
        CheckError = False
        Try
            Dim SqlDb As New SqlDbToolsConOpen(ConnectionString)
            SqlDb.ExecQuery(Query, Nothing, True)
            ' -1 is the success value; any other number marks the query as failed.
            If (SqlDb.NumberError <> -1) Then
                CheckError = True
                Return False
            End If

            Return True
        Catch ex As Exception
            CheckError = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' As in RunQuery, a NumberError other than -1, or an exception, sets CheckError.
    ''' </summary>
    Public Sub DeletAllScript()
        CheckError = False
        Try
            Dim SqlDb As New SqlDbToolsConOpen(ConnectionString)
            SqlDb.ExecQuery(DropScriptWithoutTable, Nothing, True)
            If (SqlDb.NumberError <> -1) Then
                CheckError = True
            End If
        Catch ex As Exception
            CheckError = True
        End Try
    End Sub
#End Region

End Class
