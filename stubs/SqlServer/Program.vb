' =====================================================================================================
'  SqlServerStandIn: a STAND-IN for Microsoft SQL Server, not a database server.
'
'  SQL Server cannot run on this project's machines, so this small console program takes its place
'  for the library's own System.Data.SqlClient code (Mono's managed client). It listens on 127.0.0.1
'  and speaks just enough of the TDS 7.4 protocol for the calls the library makes: PRELOGIN (answered
'  with "encryption not supported"), LOGIN7 (any user and password), SQL batches, the reset bit of
'  pooled connections and ATTENTION. Each catalog is a SQLite file in the data folder; the T-SQL the
'  library sends is translated to SQLite (TSqlCatalog.vb) and the replies carry typed columns, row
'  counts and real ERROR tokens, so the client raises SqlException where SQL Server would.
'  It is written from the published TDS specification; it has no security, no locking beyond
'  SQLite's own, no stored procedures and no parameters, and is meant for tests and development only.
'
'  Usage: SqlServerStandIn [--port N] [--data FOLDER] [FILE.sql ...]
'    --port   TCP port on 127.0.0.1 (default 1433; 0 picks a free one, printed on the first line)
'    --data   folder holding one SQLite file per catalog (default: a folder in the temp folder)
'    FILE.sql T-SQL scripts (statements ended by ';' or GO lines) loaded into every catalog that is
'             created, i.e. the first time a login names a catalog that has no file yet
' =====================================================================================================
Option Strict On

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim intPort As Integer = 1433
        Dim strData As String = Path.Combine(Path.GetTempPath(), "SqlServerStandIn")
        Dim intArg As Integer = 0
        While intArg < args.Length
            Select Case args(intArg)
                Case "--port"
                    intArg += 1
                    intPort = Integer.Parse(args(intArg))
                Case "--data"
                    intArg += 1
                    strData = args(intArg)
                Case Else
                    If Not args(intArg).EndsWith(".sql", StringComparison.OrdinalIgnoreCase) OrElse Not File.Exists(args(intArg)) Then
                        Console.Error.WriteLine("usage: SqlServerStandIn [--port N] [--data FOLDER] [FILE.sql ...]")
                        Return 2
                    End If
                    TSqlCatalog.ScriptFiles.Add(Path.GetFullPath(args(intArg)))
            End Select
            intArg += 1
        End While

        Directory.CreateDirectory(strData)
        TSqlCatalog.DataFolder = Path.GetFullPath(strData)

        Dim objListener As New TcpListener(IPAddress.Loopback, intPort)
        objListener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & CType(objListener.LocalEndpoint, IPEndPoint).Port &
                          ", catalogs in " & TSqlCatalog.DataFolder)

        ' One thread per connection: the library keeps several connections open at once.
        Do
            Dim objSession As New TdsSession(objListener.AcceptTcpClient())
            Dim objThread As New Thread(AddressOf objSession.Run) With {.IsBackground = True}
            objThread.Start()
        Loop
    End Function

End Module
