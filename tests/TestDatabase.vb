' Mono's Windows Forms and the shared MDB.Server are not safe for parallel tests.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points MDB.Server at a new database in a temporary folder, made from the program's DataBase.sql.
''' </summary>
Module TestDatabase
    Public Function Open() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "DataBase.sql"), IO.Path.Combine(folder, "DataBase.sql"))
        If MDB.Server.Connection.State = ConnectionState.Open Then
            MDB.Server.Close()
        End If
        MDB.Server.Connection.ConnectionString = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source = " & folder & "\DataBase.mdb;"
        MDB.Server.Open()
        Return folder
    End Function
End Module
