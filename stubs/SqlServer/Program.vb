' Stands in for Microsoft SQL Server: a small TDS 7.4 server on 127.0.0.1 for the site's
' System.Data.SqlClient (Mono 6.8). Each statement runs for real on a SQLite file.
' Usage: SqlServer --port 14330 --db file.db [--init a.sql --init b.sql ...]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program
    Public ConnStr As String

    Function Main(args As String()) As Integer
        Dim port = 14330, db = "", inits As New List(Of String)
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--db" : db = args(i + 1)
                Case "--init" : inits.Add(args(i + 1))
            End Select
        Next
        If db = "" Then Console.Error.WriteLine("usage: SqlServer --port N --db FILE [--init SQL ...]") : Return 2
        ConnStr = New SqliteConnectionStringBuilder With {.DataSource = Path.GetFullPath(db)}.ToString()
        If Not File.Exists(db) Then
            Try
                Using c As New SqliteConnection(ConnStr)
                    c.Open()
                    Using tx = c.BeginTransaction()
                        For Each f In inits
                            For Each s In Tsql.Translate(File.ReadAllText(f))
                                Using cmd = c.CreateCommand()
                                    cmd.Transaction = tx
                                    cmd.CommandText = s
                                    cmd.ExecuteNonQuery()
                                End Using
                            Next
                        Next
                        tx.Commit()
                    End Using
                End Using
            Catch ex As Exception
                SqliteConnection.ClearAllPools()
                File.Delete(db)
                Console.Error.WriteLine("init failed: " & ex.Message)
                Return 1
            End Try
        End If
        ' Listens only on the loopback address, so no other host can connect, unlike SQL Server,
        ' which can accept connections from the network.
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Console.WriteLine("ready")
        Console.Out.Flush()
        Do
            Dim client = l.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    Sub Serve(client As TcpClient)
        Try
            Using client
                Using s As New Session(client.GetStream())
                    s.Run()
                End Using
            End Using
        Catch ex As IOException
        Catch ex As SocketException
        End Try
    End Sub
End Module
