' Stands in for Microsoft SQL Server. A small TDS server on 127.0.0.1 that keeps each database as
' one SQLite file (Mono.Data.Sqlite) in its data folder, with its logins in logins.txt there.
' Command line: SqlServerStandIn.exe [port] [dataFolder]   (defaults: 1433, ./SqlData)

Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Program
    Public Sub Main(args As String())
        Dim port As Integer = 1433
        If args.Length > 0 Then port = CInt(args(0))
        Dim folder = If(args.Length > 1, args(1), Path.Combine(Environment.CurrentDirectory, "SqlData"))
        Dim srv As New Server(Path.GetFullPath(folder))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & ", data folder " & srv.DataFolder)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim s As New Session(srv, client)
            Dim t As New Thread(AddressOf s.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Module

''' <summary>What all sessions share: the data folder, the logins and the list of databases.</summary>
Public Class Server
    Public ReadOnly DataFolder As String
    Public ReadOnly Sessions As New List(Of Session)
    Public ReadOnly Lock As New Object
    Private ReadOnly CatalogFile As String
    Private ReadOnly LoginsFile As String
    Public Const DefaultSaPassword As String = "StandIn.sa1"

    Sub New(folder As String)
        DataFolder = folder
        Directory.CreateDirectory(folder)
        CatalogFile = Path.Combine(folder, "databases.txt")
        LoginsFile = Path.Combine(folder, "logins.txt")
        If Not File.Exists(LoginsFile) Then
            File.WriteAllText(LoginsFile, "# login<TAB>password, one a line" & vbLf & "sa" & vbTab & DefaultSaPassword & vbLf)
        End If
        If Not File.Exists(CatalogFile) Then
            Dim lines As New List(Of String)
            For Each f In Directory.GetFiles(folder, "*.mdf")
                lines.Add(Path.GetFileNameWithoutExtension(f) & vbTab & f)
            Next
            File.WriteAllLines(CatalogFile, lines)
        End If
        If DatabaseFile("master") Is Nothing Then Register("master", Path.Combine(folder, "master.mdf"))
        If Not File.Exists(DatabaseFile("master")) Then Mono.Data.Sqlite.SqliteConnection.CreateFile(DatabaseFile("master"))
    End Sub

    Public Function CheckLogin(user As String, password As String) As Boolean
        For Each line In File.ReadAllLines(LoginsFile)
            If line.StartsWith("#") Then Continue For
            Dim p = line.Split(vbTab(0))
            If p.Length >= 2 AndAlso String.Equals(p(0), user, StringComparison.OrdinalIgnoreCase) AndAlso p(1) = password Then Return True
        Next
        Return False
    End Function

    ''' <summary>The databases as (name, file) pairs, master first.</summary>
    Public Function Databases() As List(Of String())
        SyncLock Lock
            Dim l As New List(Of String())
            For Each line In File.ReadAllLines(CatalogFile)
                Dim p = line.Split(vbTab(0))
                If p.Length >= 2 AndAlso p(0) <> "" Then l.Add(p)
            Next
            l.Sort(Function(a, b) If(a(0).ToLower = "master", -1, If(b(0).ToLower = "master", 1, 0)))
            Return l
        End SyncLock
    End Function

    ''' <summary>The file of a database, or Nothing. A file NAME.mdf put into the data folder
    ''' (for example with the sqlite3 tool) is a database NAME as well.</summary>
    Public Function DatabaseFile(name As String) As String
        SyncLock Lock
            For Each d In Databases()
                If String.Equals(d(0), name, StringComparison.OrdinalIgnoreCase) Then Return d(1)
            Next
            Dim f = Path.Combine(DataFolder, name & ".mdf")
            If name.IndexOfAny(Path.GetInvalidFileNameChars) < 0 AndAlso File.Exists(f) AndAlso
                  Not File.ReadAllText(CatalogFile).Contains(vbTab & f & vbTab & "detached") Then
                Register(name, f)
                Return f
            End If
            Return Nothing
        End SyncLock
    End Function

    Public Function CanonicalName(name As String) As String
        For Each d In Databases()
            If String.Equals(d(0), name, StringComparison.OrdinalIgnoreCase) Then Return d(0)
        Next
        Return name
    End Function

    Public Sub Register(name As String, file As String)
        SyncLock Lock
            Dim lines = IO.File.ReadAllLines(CatalogFile).Where(Function(l) Not l.EndsWith(vbTab & file & vbTab & "detached")).ToList
            lines.Add(name & vbTab & file)
            IO.File.WriteAllLines(CatalogFile, lines)
        End SyncLock
    End Sub

    ''' <summary>Takes a database off the list; a detached file is not picked up by name again.</summary>
    Public Sub Unregister(name As String, detached As Boolean)
        SyncLock Lock
            Dim f = DatabaseFile(name)
            Dim lines = File.ReadAllLines(CatalogFile).Where(Function(l) Not l.Split(vbTab(0))(0).Equals(name, StringComparison.OrdinalIgnoreCase)).ToList
            If detached Then lines.Add(vbTab & f & vbTab & "detached")
            File.WriteAllLines(CatalogFile, lines)
        End SyncLock
    End Sub

    ''' <summary>Sessions other than the given one whose current database is this one.</summary>
    Public Function InUse(name As String, except As Session) As Boolean
        SyncLock Lock
            Return Sessions.Any(Function(s) s IsNot except AndAlso String.Equals(s.Database, name, StringComparison.OrdinalIgnoreCase))
        End SyncLock
    End Function

    ''' <summary>Maps a path from a command to this machine: a Windows path (C:\x\y.palbk) goes
    ''' into the data folder (DATA/x/y.palbk); backslashes become slashes.</summary>
    Public Function MapPath(p As String) As String
        Dim s = p.Trim
        If s.Length >= 2 AndAlso s(1) = ":"c Then
            s = s.Substring(2).Replace("\"c, "/"c).TrimStart("/"c)
            Return Path.Combine(DataFolder, s)
        End If
        s = s.Replace("\"c, "/"c)
        If Not s.StartsWith("/") Then s = Path.Combine(DataFolder, s)
        Return s
    End Function
End Class
