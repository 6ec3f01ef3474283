' Each test goes through UpdateTables as a caller does, against the SQL Server stand-in in stubs/.
Public Class UpdateTablesTests
    Private Shared ReadOnly Port As Integer = CType(SqlServer.Start(0).LocalEndpoint, IPEndPoint).Port

    Private Shared Function Tables(ByVal Port As Integer) As UpdateTables
        Return New UpdateTables($"Server=127.0.0.1,{Port};User ID=sa;Password=x;Encrypt=False;Connect Timeout=2")
    End Function

    <Fact>
    Public Sub RunQueryAnswersTrueWhenTheQueryRuns()
        Dim Db = Tables(Port)
        Assert.True(Db.RunQuery("SELECT 1"))
        Assert.False(Db.CheckError)
    End Sub

    <Fact>
    Public Sub DeletAllScriptSendsTheDropScript()
        Dim Output As New StringWriter, Before = Console.Out
        Console.SetOut(Output)
        Try
            Dim Db = Tables(Port)
            Db.DeletAllScript()
            Assert.False(Db.CheckError)
        Finally
            Console.SetOut(Before)
        End Try
        Assert.Contains("DROP type", Output.ToString())
    End Sub

    <Fact>
    Public Sub CheckVersionAnswersFalseWithNoListOfUpdates()
        Assert.False(Tables(Port).CheckVersion())
    End Sub

    <Fact>
    Public Sub AServerErrorSetsCheckErrorUntilTheNextCall()
        Dim Db = Tables(Port)
        Assert.False(Db.RunQuery("SELECT FROM WHERE"))
        Assert.True(Db.CheckError)
        Db.DeletAllScript()
        Assert.False(Db.CheckError)
        Db.RunQuery("SELECT FROM WHERE")
        Assert.True(Db.RunQuery("SELECT 1"))
        Assert.False(Db.CheckError)
    End Sub

    <Fact>
    Public Sub NothingListeningSetsCheckError()
        Dim Closed As New TcpListener(IPAddress.Loopback, 0)
        Closed.Start()
        Dim Db = Tables(CType(Closed.LocalEndpoint, IPEndPoint).Port)
        Closed.Stop()
        Assert.False(Db.RunQuery("SELECT 1"))
        Assert.True(Db.CheckError)
        Db.DeletAllScript()
        Assert.True(Db.CheckError)
    End Sub
End Class
