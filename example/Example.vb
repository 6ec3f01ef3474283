' Runs UpdateTables against the server that a connection string names:
' dotnet run --project example -- "<connection string>" "<query>"
Module Example
    Sub Main(ByVal Args As String())
        Dim Tables As New ConnectToDB.UpdateTables(Args(0))
        Console.WriteLine("RunQuery: " & Tables.RunQuery(Args(1)) & ", CheckError: " & Tables.CheckError)
        Tables.DeletAllScript()
        Console.WriteLine("DeletAllScript CheckError: " & Tables.CheckError)
        Console.WriteLine("CheckVersion: " & Tables.CheckVersion())
    End Sub
End Module
