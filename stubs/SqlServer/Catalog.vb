' The SQL Server stand-in's databases: each one a SQLite file, listed with its logical files in the
' catalog table of master (master.mdf in the data folder). It does the work of the statements
' that the setup sends: the server version query, exec sp_helpdb, USE, RESTORE DATABASE from its
' backup form, ALTER DATABASE ... MODIFY FILE, DBCC SHRINKDATABASE, and SQL on the tables.
' Backup form: a text file whose lines "-- FILE <logical name> ROWS|LOG" name the database's
' files, followed by the SQL that rebuilds its tables and rows.
' Paths are given and shown in Windows form (backslashes), as a Windows server would.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Module Catalog

    Private folder As String
    Private version As String
    Private ReadOnly gate As New Object

    Public Sub Open(datafolder As String, productversion As String)
        folder = datafolder
        version = productversion
        Directory.CreateDirectory(folder)
        Using db = Connect(Path.Combine(folder, "master.mdf"))
            Run(db, "CREATE TABLE IF NOT EXISTS catalog_files (dbname TEXT COLLATE NOCASE, logical TEXT COLLATE NOCASE, physical TEXT, usage TEXT)")
            If Files("master").Count = 0 Then
                Run(db, "INSERT INTO catalog_files VALUES ('master', 'master', @p0, 'ROWS'), ('master', 'mastlog', @p1, 'LOG')", Path.Combine(folder, "master.mdf"), Path.Combine(folder, "mastlog.ldf"))
            End If
        End Using
    End Sub

    Private Function Connect(file As String) As SqliteConnection
        Dim db As New SqliteConnection("Data Source=" & file & ";Version=3")
        db.Open()
        Return db
    End Function

    Private Function Run(db As SqliteConnection, sql As String, ParamArray values() As Object) As Integer
        Using cmd As New SqliteCommand(sql, db)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>The files of a database: logical name, physical path, usage (ROWS or LOG).</summary>
    Private Function Files(dbname As String) As List(Of String())
        Dim list As New List(Of String())
        Using db = Connect(Path.Combine(folder, "master.mdf"))
            Using cmd As New SqliteCommand("SELECT logical, physical, usage, dbname FROM catalog_files WHERE dbname = @p0 ORDER BY usage DESC", db)
                cmd.Parameters.AddWithValue("@p0", dbname)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        list.Add({r.GetString(0), r.GetString(1), r.GetString(2), r.GetString(3)})
                    End While
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>The files of a database that must exist.</summary>
    Private Function FilesOf(dbname As String) As List(Of String())
        Dim list As List(Of String()) = Files(dbname)
        If list.Count = 0 Then Throw New SqlError(911, "Database '" & dbname & "' does not exist. Make sure that the name is entered correctly.")
        Return list
    End Function

    Private Function DataFile(dbname As String) As String
        Return Files(dbname).First(Function(f) f(2) = "ROWS")(1)
    End Function

    Private Function Local(windowspath As String) As String
        Return windowspath.Replace("\"c, "/"c)
    End Function

    Private Function Windows(localpath As String) As String
        Return localpath.Replace("/"c, "\"c)
    End Function

    Private Class SqlError
        Inherits Exception
        Public ReadOnly Number As Integer
        Public Sub New(number As Integer, message As String)
            MyBase.New(message)
            Me.Number = number
        End Sub
    End Class

    Public Sub Execute(sql As String, session As Session, reply As TokenWriter)
        ' Every statement from every connection waits on this one lock, so batches run one at a
        ' time, whereas SQL Server runs the batches of different sessions side by side.
        SyncLock gate
            Try
                Dim text As String = sql.Trim().TrimEnd(";"c).Trim()
                Dim m As Match
                ' USE is taken only when it is the whole batch. A USE inside a longer batch goes
                ' on to SQLite as it stands, whereas SQL Server switches database partway through
                ' a batch.
                m = Regex.Match(text, "^use\s+\[?([^\]\s]+)\]?$", RegexOptions.IgnoreCase)
                If m.Success Then
                    Dim created As String = FilesOf(m.Groups(1).Value)(0)(3)
                    reply.EnvChange(1, created, session.Database)
                    session.Database = created
                    reply.Done(0, 0, 0)
                    Return
                End If
                m = Regex.Match(text, "^exec\s+sp_helpdb\s+'?([^'\s]+)'?$", RegexOptions.IgnoreCase)
                If m.Success Then
                    HelpDb(m.Groups(1).Value, reply)
                    Return
                End If
                m = Regex.Match(text, "^RESTORE\s+DATABASE\s+(\w+)\s+FROM\s+DISK\s*=\s*'((?:[^']|'')*)'\s+WITH\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If m.Success Then
                    Restore(m.Groups(1).Value, m.Groups(2).Value.Replace("''", "'"), m.Groups(3).Value)
                    reply.Done(0, 0, 0)
                    Return
                End If
                m = Regex.Match(text, "^ALTER\s+DATABASE\s+(\w+)\s+MODIFY\s+FILE\s*\(\s*NAME\s*=\s*'([^']*)'\s*,\s*NEWNAME\s*=\s*'([^']*)'\s*\)$", RegexOptions.IgnoreCase)
                If m.Success Then
                    RenameFile(m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value)
                    reply.Done(0, 0, 0)
                    Return
                End If
                m = Regex.Match(text, "^DBCC\s+SHRINKDATABASE\s*\(\s*(\w+)\s*\)$", RegexOptions.IgnoreCase)
                If m.Success Then
                    ' SQL Server answers DBCC SHRINKDATABASE with a result set of each file's
                    ' sizes. Here it gives no rows and only vacuums the SQLite data file, leaving
                    ' the log file as it is.
                    If Files(m.Groups(1).Value).Count = 0 Then Throw New SqlError(2520, "Could not find database '" & m.Groups(1).Value & "'.")
                    Using db = Connect(DataFile(m.Groups(1).Value))
                        Run(db, "VACUUM")
                    End Using
                    reply.Done(0, 0, 0)
                    Return
                End If
                Query(Translate(sql), session, reply)
            Catch ex As SqlError
                reply.ErrorToken(ex.Number, 16, ex.Message)
                reply.Done(&H2, 0, 0)
            Catch ex As SqliteException
                ' SQLite's errors all come back as number 50000 with SQLite's own message, not as
                ' the SQL Server error number that the same fault would raise there.
                reply.ErrorToken(50000, 16, ex.Message)
                reply.Done(&H2, 0, 0)
            End Try
        End SyncLock
    End Sub

    ''' <summary>The T-SQL forms that the setup sends, in SQLite's words.</summary>
    Private Function Translate(sql As String) As String
        sql = Regex.Replace(sql, "SERVERPROPERTY\s*\(\s*'productversion'\s*\)", "'" & version & "'", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bSUBSTRING\s*\(", "substr(", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bAS\s+N?VARCHAR(\s*\(\s*\w+\s*\))?\s*\)", "AS TEXT)", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\bAS\s+FLOAT\s*\)", "AS REAL)", RegexOptions.IgnoreCase)
        Return Regex.Replace(sql, "\bTRUNCATE\s+TABLE\b", "DELETE FROM", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Runs SQL on the session's database and returns each statement's rows.</summary>
    Private Sub Query(sql As String, session As Session, reply As TokenWriter)
        Dim results As New List(Of Tuple(Of List(Of String), List(Of Object())))
        Dim changed As Integer
        Using db = Connect(DataFile(session.Database))
            Using cmd As New SqliteCommand(sql, db)
                Using r = cmd.ExecuteReader()
                    Do
                        If r.FieldCount > 0 Then
                            Dim names As New List(Of String)
                            For i As Integer = 0 To r.FieldCount - 1
                                names.Add(r.GetName(i))
                            Next
                            Dim rows As New List(Of Object())
                            While r.Read()
                                Dim row(r.FieldCount - 1) As Object
                                r.GetValues(row)
                                rows.Add(row)
                            End While
                            results.Add(Tuple.Create(names, rows))
                        End If
                    Loop While r.NextResult()
                    changed = r.RecordsAffected
                End Using
            End Using
        End Using
        For i As Integer = 0 To results.Count - 1
            reply.Result(results(i).Item1, results(i).Item2, i < results.Count - 1 OrElse changed > 0)
        Next
        If results.Count = 0 OrElse changed > 0 Then reply.Done(&H10, &HC3, Math.Max(changed, 0))
    End Sub

    ''' <summary>exec sp_helpdb: the database, then its files (the third column the file name).</summary>
    Private Sub HelpDb(dbname As String, reply As TokenWriter)
        Dim list As List(Of String()) = Files(dbname)
        If list.Count = 0 Then Throw New SqlError(15010, "The database '" & dbname & "' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
        Dim size As Long = list.Sum(Function(f) If(File.Exists(f(1)), New FileInfo(f(1)).Length, 0L))
        ' owner, dbid, status and compatibility_level are fixed values here ("sa", 1, ONLINE,
        ' 100), and so are maxsize and growth in the file rows. Sizes are the files' lengths on
        ' disk. SQL Server reports each database's own settings and allocated sizes.
        reply.Result({"name", "db_size", "owner", "dbid", "created", "status", "compatibility_level"},
                     {New Object() {list(0)(3), (size / 1048576.0).ToString("0.00") & " MB", "sa", 1L, File.GetCreationTime(list(0)(1)).ToString("MMM d yyyy"), "Status=ONLINE", 100L}}, True)
        reply.Result({"name", "fileid", "filename", "filegroup", "size", "maxsize", "growth", "usage"},
                     list.Select(Function(f, i) New Object() {f(0), CLng(i + 1), Windows(f(1)), If(f(2) = "ROWS", "PRIMARY", Nothing),
                                                              (If(File.Exists(f(1)), New FileInfo(f(1)).Length, 0L) \ 1024) & " KB", "Unlimited", "10%",
                                                              If(f(2) = "ROWS", "data only", "log only")}).ToList(), False)
    End Sub

    ''' <summary>RESTORE DATABASE ... FROM DISK ... WITH MOVE 'logical' TO 'path', ... [, REPLACE].</summary>
    Private Sub Restore(dbname As String, backup As String, options As String)
        If Not File.Exists(Local(backup)) Then Throw New SqlError(3201, "Cannot open backup device '" & backup & "'. Operating system error 2(The system cannot find the file specified.).")
        Dim script As String = File.ReadAllText(Local(backup))
        Dim backupfiles = Regex.Matches(script, "^-- FILE (\S+) (ROWS|LOG)\s*$", RegexOptions.Multiline).Cast(Of Match)().ToDictionary(Function(f) f.Groups(1).Value, Function(f) f.Groups(2).Value, StringComparer.OrdinalIgnoreCase)
        If backupfiles.Count = 0 Then Throw New SqlError(3241, "The media family on device '" & backup & "' is incorrectly formed. SQL Server cannot process this media family.")
        Dim moves As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each mv As Match In Regex.Matches(options, "MOVE\s+'([^']*)'\s+TO\s+'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            If Not backupfiles.ContainsKey(mv.Groups(1).Value) Then Throw New SqlError(3234, "Logical file '" & mv.Groups(1).Value & "' is not part of database '" & dbname & "'. Use RESTORE FILELISTONLY to list the logical file names.")
            moves(mv.Groups(1).Value) = Local(mv.Groups(2).Value.Replace("''", "'"))
        Next
        Dim replace As Boolean = Regex.IsMatch(options, "\bREPLACE\b", RegexOptions.IgnoreCase)
        Dim existing As List(Of String()) = Files(dbname)
        If existing.Count > 0 AndAlso Not replace Then Throw New SqlError(3154, "The backup set holds a backup of a database other than the existing '" & dbname & "' database.")
        For Each f In existing
            File.Delete(f(1))
        Next
        Using master = Connect(Path.Combine(folder, "master.mdf"))
            Run(master, "DELETE FROM catalog_files WHERE dbname = @p0", dbname)
            For Each f In backupfiles
                Dim physical As String = If(moves.ContainsKey(f.Key), moves(f.Key), Path.Combine(folder, dbname & If(f.Value = "ROWS", ".mdf", "_log.ldf")))
                File.Delete(physical)
                If f.Value = "ROWS" Then
                    Using db = Connect(physical)
                        Run(db, script)
                    End Using
                Else
                    ' The log file is created empty, whereas a SQL Server restore writes the log
                    ' from the backup.
                    File.WriteAllBytes(physical, {})
                End If
                Run(master, "INSERT INTO catalog_files VALUES (@p0, @p1, @p2, @p3)", dbname, f.Key, physical, f.Value)
            Next
        End Using
    End Sub

    ''' <summary>ALTER DATABASE ... MODIFY FILE (NAME = 'old', NEWNAME = 'new').</summary>
    Private Sub RenameFile(dbname As String, logical As String, newname As String)
        FilesOf(dbname)
        Using master = Connect(Path.Combine(folder, "master.mdf"))
            If Run(master, "UPDATE catalog_files SET logical = @p2 WHERE dbname = @p0 AND logical = @p1", dbname, logical, newname) = 0 Then
                Throw New SqlError(5041, "MODIFY FILE failed. File '" & logical & "' does not exist.")
            End If
        End Using
    End Sub

End Module
