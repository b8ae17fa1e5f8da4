Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports FirebirdSql.Data.Firebird
Imports FirebirdSql.Data.Firebird.Isql

''' <summary>
''' A fresh vault database made from src/ZenneRix/NewDataScript.sql the way
''' frmAdd_EditRepository.NewRepository makes one (CreateDatabase, FbScript, FbBatchExecution),
''' then DEFAULTCABINET as MainModule.Default_Cabinet_Task runs it on first start.
''' </summary>
Public Class VaultDb
    Implements IDisposable

    ''' <summary>
    ''' Directory that holds src/ZenneRix, found by FindRepoRoot. The schema test reads the
    ''' program's .vb files and NewDataScript.sql under it.
    ''' </summary>
    Public ReadOnly RepoRoot As String
    ''' <summary>
    ''' Unique per fixture because the GUID "N" form is 32 hex digits without dashes. Dispose
    ''' deletes this folder with everything in it.
    ''' </summary>
    Public ReadOnly Folder As String
    ''' <summary>
    ''' Opened in the constructor and shared by every test of the class through the fixture. Dispose
    ''' closes it.
    ''' </summary>
    Public ReadOnly Connection As FbConnection

    ''' <summary>
    ''' The steps must run in this order. The Tab folder has to exist before CreateDatabase. The
    ''' script is parsed before the connection runs it. DEFAULTCABINET can only run after the
    ''' script, because a newly created database has no procedures of its own.
    ''' </summary>
    Public Sub New()
        RepoRoot = FindRepoRoot()
        Folder = Path.Combine(Path.GetTempPath(), "vaultdb-" & Guid.NewGuid().ToString("N"))
        ' The connection string puts the database file inside Folder\Tab, so this subfolder must
        ' exist first.
        Directory.CreateDirectory(Path.Combine(Folder, "Tab"))
        ' The server runs as its own user and must be able to create the file here.
        If Path.DirectorySeparatorChar = "/"c Then
            ' The server runs as its own user, so the whole temp tree is opened up before the
            ' database is created. Quoting keeps a temp path with spaces intact, and WaitForExit
            ' makes sure the permissions are in place before CreateDatabase runs.
            Using p = Process.Start("chmod", "-R 777 """ & Folder & """")
                p.WaitForExit()
            End Using
        End If
        ' The database file is Tab\DVPSDB.FDB under Folder, on a local server named after this
        ' machine.
        Dim cs = "Local Server=" & Environment.MachineName & ";Database=" & Folder & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=masterkey"
        ' Creates an empty database file. It has no tables until the script batch has run.
        FbConnection.CreateDatabase(cs)
        Dim script As New FbScript(Path.Combine(RepoRoot, "src", "ZenneRix", "NewDataScript.sql"))
        ' Splits the script file into single statements, which are then available in
        ' script.Results.
        script.Parse()
        Connection = New FbConnection(cs)
        Connection.Open()
        Dim batch As New FbBatchExecution(Connection)
        For Each st In script.Results
            batch.SqlStatements.Add(st)
        Next
        ' Runs the parsed statements one after another on the open connection.
        batch.Execute()
        ' Runs with no parameters, in the same way as the program does on its first start.
        Using cmd As New FbCommand With {.CommandText = "DEFAULTCABINET", .CommandType = CommandType.StoredProcedure, .Connection = Connection}
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' CallerFilePath fills source with this file's path at compile time. The three start points
    ''' are tried in order, and each is walked up parent by parent until GetDirectoryName gives an
    ''' empty result. Example: starting from .../repo/tests/ZenneRix.Tests, it goes up to
    ''' .../repo/tests and then to .../repo, where src/ZenneRix exists.
    ''' </summary>
    Private Shared Function FindRepoRoot(<CallerFilePath> Optional source As String = "") As String
        For Each start In {Path.GetDirectoryName(source), AppDomain.CurrentDomain.BaseDirectory, Directory.GetCurrentDirectory()}
            Dim d = start
            While Not String.IsNullOrEmpty(d)
                If Directory.Exists(Path.Combine(d, "src", "ZenneRix")) Then Return d
                d = Path.GetDirectoryName(d)
            End While
        Next
        ' Reached only when none of the three parent chains holds src/ZenneRix.
        Throw New DirectoryNotFoundException("repository root (with src/ZenneRix) not found")
    End Function

    ''' <summary>
    ''' ClearAllPools releases pooled connections that could still hold the file. A failed delete is
    ''' swallowed, so cleanup never fails the test run.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Connection.Close()
        FbConnection.ClearAllPools()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' With IClassFixture, xUnit builds one VaultDb for all tests of this class and disposes it
''' afterwards. Rows committed by one test stay visible to the others.
''' </summary>
Public Class DatabaseSchemaTests
    Implements IClassFixture(Of VaultDb)

    Private ReadOnly db As VaultDb

    Public Sub New(fixture As VaultDb)
        db = fixture
    End Sub

    ' --- Names in the program's SQL -------------------------------------------------------------

    Private Shared ReadOnly Keywords As New HashSet(Of String)(
        ("select from where and or not in like is null order by group having distinct first skip as on join inner " &
         "left right outer count max min sum avg upper lower cast substring for case when then else end integer int " &
         "timestamp date values set into insert update delete desc asc between exists containing starting with " &
         "varchar char numeric all union current_date current_timestamp").Split(" "c), StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Decides what counts as SQL. A text qualifies if it starts with SELECT and has FROM anywhere
    ''' later (Singleline lets the match span line breaks), INSERT INTO name, UPDATE name SET, or
    ''' DELETE FROM name followed by WHERE or the end of the text. "select 1" without FROM is not
    ''' SQL.
    ''' </summary>
    Private Shared ReadOnly SqlStart As New Regex("^\s*(select\b.*\bfrom\b|insert\s+into\s+\w+|update\s+\w+\s+set\b|delete\s+from\s+\w+\s*(where\b|$))", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    Private Shared ReadOnly Token As New Regex("'(?:[^']|'')*'|@\w+|[A-Za-z_][\w$]*(?:\.[A-Za-z_][\w$]*)?|\d+(?:\.\d+)?|\?|\S")
    ''' <summary>
    ''' Captures only a quoted bare identifier. CommandText = "NEWDRAWER" gives NEWDRAWER, while a
    ''' quoted "select ..." never matches because of the space.
    ''' </summary>
    Private Shared ReadOnly ProcCall As New Regex("(?:CommandText\s*=\s*|FbCommand\()""([A-Za-z_]\w*)""")

    ''' <summary>The string literals of one logical VB line joined, a non-literal part as " ? ".
    ''' A literal passed as a later argument (Format(d, "MM/dd")) or indexing (row("ID")) is left out.</summary>
    Private Shared Function Literals(code As String) As String
        ' Holds collected literals, with Nothing standing for one run of non-literal code.
        ' Consecutive non-literal characters collapse into a single Nothing.
        Dim parts As New List(Of String)
        Dim i = 0
        ' The last non-space character seen outside a literal. It tells whether a literal is an
        ' argument.
        Dim prev = " "c
        While i < code.Length
            Dim c = code(i)
            If c = """"c Then
                ' The code before the quote, checked for ending in "name(".
                Dim before = code.Substring(0, i).TrimEnd()
                Dim sb As New Text.StringBuilder
                i += 1
                While i < code.Length
                    If code(i) = """"c Then
                        ' A doubled quote inside a literal is an escaped quote, so one quote is
                        ' appended and both characters are skipped.
                        If i + 1 < code.Length AndAlso code(i + 1) = """"c Then sb.Append(""""c) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(code(i)) : i += 1
                End While
                ' A literal after a comma is always dropped. A literal after "name(" is dropped
                ' only once a literal has already been collected. So New FbCommand("select ...")
                ' keeps its SQL, while in "... id='" & row("ID") the "ID" is dropped.
                Dim isArg = prev = ","c OrElse (prev = "("c AndAlso parts.Any(Function(p) p IsNot Nothing) AndAlso Regex.IsMatch(before, "\w\($"))
                If Not isArg Then parts.Add(sb.ToString())
                prev = """"c
            ElseIf c = "'"c Then
                ' An apostrophe outside a literal starts a VB comment, so the rest of the line is
                ' ignored.
                Exit While
            ElseIf Not Char.IsWhiteSpace(c) Then
                ' &, +, (, ) and _ are concatenation, grouping or continuation and are not
                ' counted. Any other character, such as an identifier letter or a comma, adds one
                ' Nothing.
                If "&+()_".IndexOf(c) < 0 AndAlso (parts.Count = 0 OrElse parts(parts.Count - 1) IsNot Nothing) Then parts.Add(Nothing)
                prev = c
            End If
            i += 1
        End While
        ' Everything before the first literal that starts with a SQL verb is dropped. Example:
        ' cmd.CommandText = "select a from T where id=" & x becomes "select a from T where id= ?
        ' ".
        For k = 0 To parts.Count - 1
            If parts(k) IsNot Nothing AndAlso Regex.IsMatch(parts(k), "^\s*(select|insert|update|delete)\b", RegexOptions.IgnoreCase) Then
                parts = parts.Skip(k).ToList() : Exit For
            End If
        Next
        ' Each Nothing becomes " ? ". Parse reads that as a value known only at run time.
        Return String.Concat(parts.Select(Function(p) If(p, " ? ")))
    End Function

    ''' <summary>Every SQL text of the .vb files of GarveDex and ZenneRix, with file:line. A string built up over
    ''' several lines (s = "select ..." then s = s &amp; "...") counts as one text.</summary>
    Private Iterator Function SqlTexts() As IEnumerable(Of KeyValuePair(Of String, String))
        ' Files are sorted so that the texts, and so the failure list, come out in a stable order.
        For Each part In {"GarveDex", "ZenneRix"}
            For Each file In Directory.GetFiles(Path.Combine(db.RepoRoot, "src", part), "*.vb").OrderBy(Function(f) f)
                If Path.GetFileName(file).ToLowerInvariant().Contains(".designer.") Then Continue For
                Dim lines = IO.File.ReadAllLines(file)
                ' Maps a variable name, case-insensitive as in VB, to its first location and the
                ' text accumulated so far. This is for strings built over several statements.
                Dim acc As New Dictionary(Of String, KeyValuePair(Of String, String))(StringComparer.OrdinalIgnoreCase)
                Dim n = 0
                While n < lines.Length
                    ' The 1-based line number of the first physical line of this logical line.
                    Dim where = Path.GetFileName(file) & ":" & (n + 1)
                    Dim buf = lines(n)
                    n += 1
                    ' A trailing " _" continues the line, so the next physical line is joined on
                    ' with a space.
                    While Regex.IsMatch(buf, "\s_\s*$") AndAlso n < lines.Length
                        buf = Regex.Replace(buf, "\s_\s*$", " ") & lines(n)
                        n += 1
                    End While
                    ' Matches a self-append such as s = s & ... or s = (s + ....
                    Dim m = Regex.Match(buf, "^\s*([\w.]+)\s*=\s*\(?\s*([\w.]+)\s*[&+]")
                    ' Text is appended only while the variable has pending text. Only the part
                    ' after the matched prefix is passed to Literals. Example: s = "select a",
                    ' then s = s & " from T", gives "select a  from T" at the first line's
                    ' location.
                    If m.Success AndAlso String.Equals(m.Groups(1).Value, m.Groups(2).Value, StringComparison.OrdinalIgnoreCase) AndAlso acc.ContainsKey(m.Groups(1).Value) Then
                        Dim old = acc(m.Groups(1).Value)
                        acc(m.Groups(1).Value) = New KeyValuePair(Of String, String)(old.Key, old.Value & " " & Literals(buf.Substring(m.Length)))
                        Continue While
                    End If
                    m = Regex.Match(buf, "^\s*([\w.]+)\s*=\s*""")
                    If m.Success Then
                        ' A new literal assignment to the same name yields the earlier text first,
                        ' so reassignments are never merged.
                        If acc.ContainsKey(m.Groups(1).Value) Then Yield acc(m.Groups(1).Value)
                        acc(m.Groups(1).Value) = New KeyValuePair(Of String, String)(where, Literals(buf))
                        Continue While
                    End If
                    ' All other lines are yielded directly. Most of them are not SQL, and Parse
                    ' discards those.
                    Yield New KeyValuePair(Of String, String)(where, Literals(buf))
                End While
                ' Accumulations still pending at the end of the file are yielded here.
                For Each v In acc.Values
                    Yield v
                Next
            Next
        Next
    End Function

    ''' <summary>Tables (alias to table), columns (table or Nothing, column) and functions of one SQL
    ''' text; Nothing when it is no SQL or names a table only at run time.</summary>
    Private Shared Function Parse(text As String) As Tuple(Of Dictionary(Of String, String), List(Of Tuple(Of String, String)), HashSet(Of String))
        ' Non-SQL returns Nothing, so the caller neither counts nor checks it.
        If Not SqlStart.IsMatch(text) Then Return Nothing
        Dim t = Token.Matches(text).Cast(Of Match)().Select(Function(x) x.Value).ToList()
        ' A name starts with a letter or underscore and is not in Keywords. This rules out
        ' parameters, literals, numbers and punctuation.
        Dim isName = Function(s As String) Regex.IsMatch(s, "^[A-Za-z_]") AndAlso Not Keywords.Contains(s)
        ' Keys are both table names and aliases, each mapped to the upper-cased table name.
        Dim tables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim k = 0
        While k < t.Count
            Dim kw = t(k).ToLowerInvariant()
            ' After FROM, JOIN, INTO or UPDATE, a comma-separated list of tables is read.
            If {"from", "join", "into", "update"}.Contains(kw) Then
                k += 1
                While k < t.Count
                    ' A "?" where a table is expected means the table name is built at run time,
                    ' so the whole text is skipped.
                    If t(k) = "?" Then Return Nothing
                    If Not isName(t(k)) Then Exit While
                    Dim tb = t(k).ToUpperInvariant()
                    tables(tb) = tb
                    k += 1
                    ' A following plain word that is not a keyword is an alias, except after INTO.
                    ' Example: "from DRAWER d, FOLDERSTRUCTURE f" gives DRAWER and D mapped to
                    ' DRAWER, and FOLDERSTRUCTURE and F mapped to FOLDERSTRUCTURE.
                    If k < t.Count AndAlso kw <> "into" AndAlso isName(t(k)) AndAlso Regex.IsMatch(t(k), "^\w+$") Then tables(t(k)) = tb : k += 1
                    If k < t.Count AndAlso t(k) = "," AndAlso kw <> "into" Then k += 1 Else Exit While
                End While
            Else
                k += 1
            End If
        End While
        Dim cols As New List(Of Tuple(Of String, String))
        Dim funcs As New HashSet(Of String)
        ' A second pass over all tokens sorts each name into function, table or column.
        For k = 0 To t.Count - 1
            Dim s = t(k)
            ' Names containing $, such as system columns, are not checked.
            If Not isName(s) OrElse s.Contains("$") Then Continue For
            ' An undotted name before "(" is a function, unless it is a table. INSERT INTO T
            ' (cols) puts a table before "(".
            If k + 1 < t.Count AndAlso t(k + 1) = "(" AndAlso Not s.Contains(".") Then
                If Not tables.ContainsKey(s) Then funcs.Add(s.ToUpperInvariant())
                Continue For
            End If
            ' Table names and aliases are not columns.
            If tables.ContainsKey(s) Then Continue For
            Dim prev = If(k > 0, t(k - 1).ToLowerInvariant(), "")
            ' Output aliases: "as x", "end x", "'lit' x", ") x", "col x".
            If prev = "as" OrElse prev = "end" OrElse prev.StartsWith("'") OrElse prev = ")" OrElse (k > 0 AndAlso isName(t(k - 1)) AndAlso Not {"from", "join", "into", "update"}.Contains(If(k > 1, t(k - 2).ToLowerInvariant(), ""))) Then Continue For
            ' The alias is resolved through the table map. Otherwise the prefix is taken as a
            ' table name. Example: d.CNAME with d mapped to DRAWER gives (DRAWER, CNAME).
            If s.Contains(".") Then
                Dim a = s.Split("."c)
                cols.Add(Tuple.Create(If(tables.ContainsKey(a(0)), tables(a(0)), a(0).ToUpperInvariant()), a(1).ToUpperInvariant()))
            Else
                ' A bare column has no owner. The test accepts it if any table of the statement
                ' has it.
                cols.Add(Tuple.Create(CStr(Nothing), s.ToUpperInvariant()))
            End If
        Next
        Return Tuple.Create(tables, cols, funcs)
    End Function

    ''' <summary>
    ''' Each row's fields are trimmed and joined with ".". A two-column query therefore gives
    ''' "TABLE.COLUMN", the same form the test checks.
    ''' </summary>
    Private Function Names(sql As String) As HashSet(Of String)
        Dim r As New HashSet(Of String)
        Using cmd As New FbCommand(sql, db.Connection), rd = cmd.ExecuteReader()
            While rd.Read()
                r.Add(String.Join(".", Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetString(i).Trim())))
            End While
        End Using
        Return r
    End Function

    ''' <summary>
    ''' Checks every name in the program's SQL and procedure calls against the catalog of the fresh
    ''' database.
    ''' </summary>
    <Fact>
    Public Sub EveryTableColumnProcedureAndFunctionTheCodeNamesExists()
        Dim tables = Names("select rdb$relation_name from rdb$relations")
        Dim columns = Names("select rdb$relation_name, rdb$field_name from rdb$relation_fields")
        Dim routines = Names("select rdb$procedure_name from rdb$procedures")
        ' Procedures and functions are merged because Parse cannot tell a call of one from a call
        ' of the other.
        routines.UnionWith(Names("select rdb$function_name from rdb$functions"))
        ' These are accepted without a catalog entry.
        Dim builtins As New HashSet(Of String)({"COALESCE", "NULLIF", "TRIM", "CHAR_LENGTH", "DATEADD", "EXTRACT"})
        ' The sorted set removes duplicates and orders the failure message.
        Dim missing As New SortedSet(Of String)
        Dim procs = 0, statements = 0
        For Each kv In SqlTexts()
            Dim p = Parse(kv.Value)
            If p Is Nothing Then Continue For
            statements += 1
            ' Distinct, because a table and its aliases map to the same name.
            Dim stTables = p.Item1.Values.Distinct().ToList()
            For Each tb In stTables
                If Not tables.Contains(tb) Then missing.Add("table " & tb & " (" & kv.Key & ")")
            Next
            For Each c In p.Item2
                ' A bare column may belong to any table of the statement, so the message shows
                ' them as A|B.X.
                Dim owners = If(c.Item1 Is Nothing, stTables, New List(Of String) From {c.Item1})
                If Not owners.Any(Function(tb) columns.Contains(tb & "." & c.Item2)) Then missing.Add("column " & String.Join("|", owners) & "." & c.Item2 & " (" & kv.Key & ")")
            Next
            For Each f In p.Item3
                If Not builtins.Contains(f) AndAlso Not routines.Contains(f) Then missing.Add("function " & f & " (" & kv.Key & ")")
            Next
        Next
        ' Stored procedure calls: CommandText = "NAME" or New FbCommand("NAME", ...) with no SQL in it.
        For Each part In {"GarveDex", "ZenneRix"}
            For Each file In Directory.GetFiles(Path.Combine(db.RepoRoot, "src", part), "*.vb")
                Dim n = 0
                For Each line In IO.File.ReadAllLines(file)
                    n += 1
                    ' Only whole-line comments are skipped.
                    If line.TrimStart().StartsWith("'") Then Continue For
                    For Each m As Match In ProcCall.Matches(line)
                        ' Counts every call site, whether the procedure exists or not.
                        procs += 1
                        If Not routines.Contains(m.Groups(1).Value.ToUpperInvariant()) Then missing.Add("procedure " & m.Groups(1).Value & " (" & Path.GetFileName(file) & ":" & n & ")")
                    Next
                Next
            Next
        Next
        ' These floors stop the test from passing with nothing checked if the scan finds almost no
        ' SQL, for example from a wrong root or a broken regex.
        Assert.True(statements > 400 AndAlso procs > 90, $"only {statements} SQL texts and {procs} procedure calls found")
        Assert.True(missing.Count = 0, "Missing from the database:" & Environment.NewLine & String.Join(Environment.NewLine, missing))
    End Sub

    ' --- A cabinet, a folder and a file, as the program makes them ----------------------------

    ''' <summary>Next id as the program's GetMaxNo gives it: prefix and max+1, zero-padded to 10.</summary>
    Private Function NextId(col As String, table As String, prefix As String, tr As FbTransaction) As String
        ' Runs inside tr, so it sees rows this transaction has already written and the next call
        ' returns the next number.
        Using cmd As New FbCommand("select max(" & col & ") from " & table, db.Connection, tr)
            Dim max = cmd.ExecuteScalar()
            ' Substring(2) drops the two-character prefix, and an empty table (NULL max) starts at
            ' 0. Example: "DR00000007" gives 7, so the result is "DR" & "8".PadLeft(8, "0"c),
            ' which is "DR00000008".
            Dim n = If(max Is DBNull.Value, 0, CInt(CStr(max).Substring(2)))
            Return prefix & (n + 1).ToString().PadLeft(10 - prefix.Length, "0"c)
        End Using
    End Function

    ''' <summary>
    ''' args alternate between a parameter name and its value. The returned command has not been
    ''' run, and the caller disposes it.
    ''' </summary>
    Private Function Proc(name As String, tr As FbTransaction, ParamArray args As Object()) As FbCommand
        Dim cmd As New FbCommand(name, db.Connection, tr) With {.CommandType = CommandType.StoredProcedure}
        For i = 0 To args.Length - 1 Step 2
            cmd.Parameters.Add(CStr(args(i)), args(i + 1))
        Next
        Return cmd
    End Function

    <Fact>
    Public Sub CabinetFolderAndFileMadeByTheProceduresReadBack()
        ' The three inserts share one transaction, which is committed before the read-backs.
        Dim tr = db.Connection.BeginTransaction()
        ' frmCanbinet_Folder.AddNewCabFol, cabinet: a DRAWER id and its top folder's id.
        Dim drawerId = NextId("DRAWERID", "DRAWER", "DR", tr)
        Dim topId = NextId("FOLDERID", "FOLDERSTRUCTURE", "FD", tr)
        Using cmd = Proc("NEWDRAWER", tr, "@INTID", 1, "@CID", drawerId, "@CNAME", "Bills", "@CDESC", "Paid bills",
                         "@FMAX", topId, "@ICONID", 25, "@AUDITFLAG", "T", "@VERSIONFLAG", "F", "@FLG", "D")
            cmd.ExecuteNonQuery()
        End Using
        ' The same form, folder: its header is the cabinet node's column 1, the top folder.
        Dim folderId = NextId("FOLDERID", "FOLDERSTRUCTURE", "FD", tr)
        ' @FHEAD = topId places the new folder under the cabinet's top folder.
        Using cmd = Proc("NEWFOLDER", tr, "@PRF", 1, "@SEC", 1, "@INTID", 1, "@FID", folderId, "@FHEAD", topId,
                         "@FNAME", "Letters", "@FDELFLG", "0", "@FDESC", "", "@AUDITFLAG", "T", "@VERSIONFLAG", "F")
            cmd.ExecuteNonQuery()
        End Using
        ' clsFileFolder.InsertContainer.
        Dim fileId = NextId("FILEID", "CONTAINER", "FL", tr)
        ' The file goes into the folder just made, with no thumbnail.
        Using cmd = Proc("NEWFILE", tr, "@FID", fileId, "@FLID", folderId, "@FNAME", "note.txt", "@FDESC", "a note",
                         "@FPATH", "", "@FSIZE", 2048, "@AUDITFLAG", "T", "@VERSIONFLAG", "F", "@vernote", "", "@THUMBNAIL", DBNull.Value)
            cmd.ExecuteNonQuery()
        End Using
        tr.Commit()

        ' frmopenvault.filldrawer: the cabinet list, 0 drawer id, 1 name, 3 top folder, "iconid".
        Dim found = False
        ' Every row is scanned, because DEFAULTCABINET has already made another cabinet in this
        ' database.
        Using cmd = Proc("SELECTDRFL", Nothing, "@INTID", 4, "@FLID", 0), rd = cmd.ExecuteReader()
            While rd.Read()
                If CStr(rd(0)) = drawerId Then
                    found = True
                    Assert.Equal("Bills", CStr(rd(1)))
                    Assert.Equal(topId, CStr(rd(3)))
                    Assert.Equal(25, CInt(rd("iconid")))
                    Assert.Equal("Paid bills", CStr(rd(4)))
                End If
            End While
        End Using
        ' Fails if no row carried the new drawer id.
        Assert.True(found, "SELECTDRFL 4 does not list the new cabinet")
        ' clsTreeviewMain.InitChildFolder: the folders of a cabinet (3) and of a folder (2).
        Using cmd = Proc("SELECTDRFL", Nothing, "@INTID", 3, "@FLID", drawerId), rd = cmd.ExecuteReader()
            ' Exactly one folder is expected under the new cabinet. The False on the second Read
            ' checks that.
            Assert.True(rd.Read())
            Assert.Equal(folderId, CStr(rd(0)))
            Assert.Equal("Letters", CStr(rd(1)))
            Assert.False(rd.Read())
        End Using
        ' With 2 and the drawer id, the first row is the top folder.
        Using cmd = Proc("SELECTDRFL", Nothing, "@INTID", 2, "@FLID", drawerId), rd = cmd.ExecuteReader()
            Assert.True(rd.Read())
            Assert.Equal(topId, CStr(rd(0)))
        End Using
        ' clsExplorerGridFill.InitDocsDrFFGV: the files of the folder.
        Using cmd = Proc("FILLFOLDERFILES", Nothing, "@INTID", 3, "@FFID", folderId), rd = cmd.ExecuteReader()
            ' Exactly one file is expected. Trim allows for blank padding in checkflag.
            Assert.True(rd.Read())
            Assert.Equal(fileId, CStr(rd(0)))
            Assert.Equal("note.txt", CStr(rd("FFNAME")))
            Assert.Equal("a note", CStr(rd(2)))
            ' Convert.ToInt64 accepts whichever integer type the provider returns.
            Assert.Equal(2048L, Convert.ToInt64(rd("FSIZE")))
            Assert.Equal("0", CStr(rd("checkflag")).Trim())
            Assert.False(rd.Read())
        End Using
        ' frmSearch / frmPref.RepositoryIndexing: "IDPATH>NAMEPATH", split on ">".
        Using cmd = Proc("GETPATH", Nothing, "@FID", fileId), rd = cmd.ExecuteReader()
            ' One row in the form "ids>names", with each half joined by backslashes from top
            ' folder to file.
            Assert.True(rd.Read())
            Dim parts = CStr(rd(0)).Split(">"c)
            Assert.Equal(topId & "\" & folderId & "\" & fileId, parts(0))
            Assert.Equal("Bills\Letters\note.txt", parts(1))
        End Using
    End Sub
End Class
