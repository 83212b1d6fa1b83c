' Stands in for Microsoft SQL Server so that the site runs here: a TDS server that hands every statement to SQLite.
' Usage: mono stubs/bin/SqlServerStandIn.exe <port> <database-file> [--create]
Module Program
    Public DbFile As String
    Public ReadOnly Gate As New Object ' one statement at a time across all connections

    Sub Main(ByVal args As String())
        Dim port = Integer.Parse(args(0))
        DbFile = Path.GetFullPath(args(1))
        If Array.IndexOf(args, "--create") > 0 OrElse Not File.Exists(DbFile) Then CreateDatabase()
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim session As New TdsSession(listener.AcceptTcpClient())
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    ' Makes the database file anew from db/schema.sql, leaving out what SQLite does not know.
    Sub CreateDatabase()
        If File.Exists(DbFile) Then File.Delete(DbFile)
        Dim schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "db", "schema.sql"))
        Using conn As New SqliteConnection("Data Source=" & DbFile)
            conn.Open()
            For Each batch In Regex.Split(schema, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                batch = Regex.Replace(batch, "\bINT\s+IDENTITY\s*\([^)]*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
                batch = Regex.Replace(batch, "\(\s*MAX\s*\)", "", RegexOptions.IgnoreCase)
                batch = Regex.Replace(batch, "\bN?VARCHAR\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase)
                For Each stmt In SqlText.Statements(SqlText.Translate(batch))
                    Using cmd As New SqliteCommand(stmt, conn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Using
    End Sub
End Module
