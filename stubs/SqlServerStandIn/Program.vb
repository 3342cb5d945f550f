' SQL Server stand-in: SQL Server cannot be had on this machine, so this small program listens
' for SQL Server's wire protocol (TDS 7.4, as Mono's System.Data.SqlClient speaks it) and hands
' every statement on to PostgreSQL through Npgsql, after TsqlTranslator has turned the T-SQL
' into PostgreSQL. It is not SQL Server; it answers only what the CalendarAdmin pages send.
'
' Settings (environment): STANDIN_PORT (default 14330), STANDIN_PG (the Npgsql connection
' string of the PostgreSQL database). With "--schema FILE" it first runs that script, batch by
' batch between GO lines, through the same translation.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Npgsql

Module Program

    Function Setting(name As String, fallback As String) As String
        Dim value = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), fallback, value)
    End Function

    Function Main(args As String()) As Integer
        Dim pg = Setting("STANDIN_PG", "Host=/var/run/postgresql;Database=calendar")
        pg &= ";Options=-c DateStyle=ISO,MDY;Pooling=false"
        Dim port = CInt(Setting("STANDIN_PORT", "14330"))

        Dim schemaAt = Array.IndexOf(args, "--schema")
        If schemaAt >= 0 Then
            Using conn As New NpgsqlConnection(pg)
                conn.Open()
                Dim translator As New TsqlTranslator(conn)
                translator.Prepare()
                For Each batch In TsqlTranslator.SplitBatches(File.ReadAllText(args(schemaAt + 1)))
                    Using cmd As New NpgsqlCommand(translator.Translate(batch), conn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            Console.WriteLine("schema loaded")
        End If

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() RunSession(client, pg))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

    Sub RunSession(client As TcpClient, pg As String)
        Try
            Using client
                Using session As New TdsSession(client.GetStream(), pg)
                    session.Run()
                End Using
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("session ended: " & ex.Message)
        End Try
    End Sub

End Module
