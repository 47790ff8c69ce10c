// Stand-in for Microsoft SQL Server: runs the statements the program sends (USE, ALTER DATABASE,
// BACKUP, RESTORE, CREATE DATABASE, the index-maintenance batch, simple SELECT/INSERT/UPDATE/DELETE)
// against the databases of the data folder. A statement it does not know is an error.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlStandIn
{
    /// <summary>One client connection: its login, current database and SET NOCOUNT.</summary>
    class Session
    {
        public string User = "", Db = "master", LoginDb = "master";
        public bool NoCount;
        public TcpClient Client;
    }

    static class Engine
    {
        public static Settings Settings;
        public static readonly object Lock = new object();
        public static readonly List<Session> Sessions = new List<Session>();
        [ThreadStatic] public static Session Current;

        static readonly RegexOptions I = RegexOptions.IgnoreCase;
        static readonly Regex RegRead = new Regex(@"^\s*DECLARE\s+(@\w+)\s+nvarchar\s*\(\s*\d+\s*\)\s*EXEC\s+master\.dbo\.xp_instance_regread\s+N'HKEY_LOCAL_MACHINE'\s*,\s*N'[^']*'\s*,\s*N'(\w+)'\s*,\s*\1\s+OUTPUT\s*SELECT\s+\1\s*$", RegexOptions.IgnoreCase);

        /// <summary>Runs a batch (or the statement of sp_executesql) and writes its tokens.</summary>
        public static void Execute(Session s, string text, IDictionary<string, object> pars, TokenWriter tw)
        {
            Current = s;
            if (Settings.Trace) Console.WriteLine("[" + s.User + "@" + s.Db + "] " + text + (pars.Count > 0 ? "  -- " + string.Join(", ", pars.Select(kv => kv.Key + "=" + (kv.Value ?? "NULL"))) : ""));
            var rr = RegRead.Match(text);
            if (rr.Success)
            {
                var rs = new ResultSet();
                rs.Cols.Add(new Col("", "nvarchar"));
                var key = rr.Groups[2].Value.ToLowerInvariant();
                // Only DefaultData and DefaultLog are answered, from the settings; any other
                // registry value comes back NULL, whereas SQL Server reads the real registry
                // entry.
                string v = key == "defaultdata" ? Settings.DefaultData : key == "defaultlog" ? Settings.DefaultLog : "";
                rs.Rows.Add(new object[] { v == "" ? null : v });
                tw.Table(rs); tw.Done(s.NoCount ? -1 : 1, true);
                return;
            }
            if (Regex.IsMatch(text, @"sys\.dm_db_index_physical_stats", I)) { Run(tw, () => Maintenance(s, text, pars, tw)); return; }
            List<string> stmts;
            try { stmts = Lexer.Statements(text); }
            catch (SqlError e) { Report(tw, e); return; }
            // A syntax error in one statement fails only that statement, and the later ones still
            // run; SQL Server compiles the whole batch first, so there such an error runs none of
            // it.
            foreach (var st in stmts) Run(tw, () => Statement(s, st, pars, tw));
        }

        static void Run(TokenWriter tw, Action a)
        {
            try { a(); }
            catch (SqlError e) { Report(tw, e); }
            catch (Exception e) { Report(tw, new SqlError(50000, e.Message)); }
        }

        static void Report(TokenWriter tw, SqlError e)
        {
            tw.Message(e.Number, 1, e.Severity, e.Message);
            if (e.Abort != null) tw.Message(3013, 1, 16, e.Abort + " is terminating abnormally.");
            tw.Done(-1, true);
        }

        static void Statement(Session s, string stmt, IDictionary<string, object> pars, TokenWriter tw)
        {
            var p = new Parser(stmt, pars);
            if (Regex.IsMatch(stmt, @"^SELECT\s+(\[?dbo\]?\s*\.\s*)?\[?IMPLEMENTVDI\]?\s*\(", I)) { ImplementVdi(s, p, tw); return; }
            var w = p.Peek().Text.ToUpperInvariant();
            if (w == "BACKUP") { Backup(s, p, tw); return; }
            if (w == "RESTORE") { Restore(s, p, tw); return; }
            if (w == "IF")
            {
                // IF OBJECT_ID('name') IS [NOT] NULL statement [ELSE statement], as GetSchema("Databases") sends it
                var m = Regex.Match(stmt, @"^IF\s+OBJECT_ID\s*\(\s*N?'((?:[^']|'')*)'\s*\)\s+IS\s+(NOT\s+)?NULL\s+(.*?)(?:\s+ELSE\s+(.*))?$", I | RegexOptions.Singleline);
                if (!m.Success) throw p.Syntax();
                bool exists;
                try { Database owner; lock (Lock) Resolve(s, new Parser(m.Groups[1].Value.Replace("''", "'"), pars).MultiName(), out owner); exists = true; }
                catch (SqlError) { exists = false; }
                var branch = exists == m.Groups[2].Success ? m.Groups[3].Value : m.Groups[4].Value;
                if (branch != "") Statement(s, branch, pars, tw); else tw.Done(-1, true);
                return;
            }
            if ((w == "EXEC" || w == "EXECUTE") && p.IsWord("sp_executesql", 1))
            {
                p.Next(); p.Next();
                var inner = p.StrValue();
                var args = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                if (p.AcceptPunct(","))
                {
                    p.StrValue();
                    while (p.AcceptPunct(",")) { var n = p.Next(); if (n.Kind != Tk.Var) throw p.Syntax(); p.ExpectPunct("="); args[n.Text] = p.Expr()(NoColumn); }
                }
                p.ExpectEnd();
                Execute(s, inner, args, tw);
                return;
            }
            lock (Lock)
            {
                switch (w)
                {
                    case "USE": p.Next(); var name = p.Ident(); p.ExpectEnd(); Use(s, name, tw); tw.Done(-1, true); return;
                    case "SET":
                        p.Next(); p.Expect("NOCOUNT");
                        // Only SET NOCOUNT is understood; other SET options such as ANSI_NULLS end
                        // in a syntax error here, while SQL Server accepts them.
                        if (p.Accept("ON")) s.NoCount = true; else { p.Expect("OFF"); s.NoCount = false; }
                        p.ExpectEnd(); tw.Done(-1, true); return;
                    case "ALTER": Alter(s, p, tw); return;
                    case "CREATE": Create(s, p, tw); return;
                    case "DROP": Drop(s, p, tw); return;
                    case "RAISERROR": RaisError(p, tw); return;
                    case "SELECT": Select(s, p, tw); return;
                    case "INSERT": case "UPDATE": case "DELETE": Modify(s, p, tw); return;
                    case "EXEC": case "EXECUTE":
                        p.Next();
                        // Every stored procedure other than sp_executesql is reported missing,
                        // including system procedures that SQL Server provides, such as sp_who.
                        throw new SqlError(2812, "Could not find stored procedure '" + string.Join(".", p.MultiName()) + "'.");
                }
            }
            throw new SqlError(102, "Incorrect syntax near '" + p.Peek().Text + "'. (The SQL Server stand-in does not support this statement.)", 15);
        }

        // ---- databases and sessions ----

        /// <summary>The database part of [db.][schema.]name, or the session's database.</summary>
        static string DbOf(Session s, List<string> parts) => parts.Count >= 3 && parts[parts.Count - 3] != "" ? parts[parts.Count - 3] : s.Db;

        static bool InUseByOther(Session s, string db)
        {
            lock (Sessions) return Sessions.Any(o => o != s && o.Db.Equals(db, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Checks that a session may enter the database (exists, not restoring, single-user free).</summary>
        public static Database Enterable(Session s, string name)
        {
            var d = Store.Get(name);
            if (d.State == "RESTORING") throw new SqlError(927, "Database '" + d.Name + "' cannot be opened. It is in the middle of a restore.", 14);
            if (d.Access == "SINGLE_USER" && InUseByOther(s, d.Name))
                throw new SqlError(924, "Database '" + d.Name + "' is already open and can only have one user at a time.", 14);
            return d;
        }

        public static void Use(Session s, string name, TokenWriter tw)
        {
            var d = Enterable(s, name);
            var old = s.Db;
            s.Db = d.Name;
            tw.EnvChange(1, d.Name, old);
            tw.Message(5701, 1, 0, "Changed database context to '" + d.Name + "'.");
        }

        static void Alter(Session s, Parser p, TokenWriter tw)
        {
            p.Expect("ALTER");
            if (p.Accept("DATABASE"))
            {
                var d = Store.Get(p.Ident());
                p.Expect("SET");
                var mode = p.Ident().ToUpperInvariant();
                if (mode != "SINGLE_USER" && mode != "MULTI_USER" && mode != "RESTRICTED_USER") throw p.Syntax();
                bool rollback = false;
                if (p.Accept("WITH"))
                {
                    // ROLLBACK AFTER n is parsed but acts like ROLLBACK IMMEDIATE, with none of
                    // the n-second wait SQL Server gives.
                    if (p.Accept("ROLLBACK")) { rollback = true; if (!p.Accept("IMMEDIATE")) { p.Expect("AFTER"); p.Number(); p.Accept("SECONDS"); } }
                    else p.Expect("NO_WAIT");
                }
                p.ExpectEnd();
                if (mode == "SINGLE_USER" && InUseByOther(s, d.Name))
                {
                    if (!rollback) throw new SqlError(5061, "ALTER DATABASE failed because a lock could not be placed on database '" + d.Name + "'. Try again later.");
                    // ROLLBACK IMMEDIATE ends the other connections to the database
                    lock (Sessions) foreach (var o in Sessions.Where(o => o != s && o.Db.Equals(d.Name, StringComparison.OrdinalIgnoreCase)).ToList()) { o.Db = "master"; o.Client.Close(); }
                    tw.Message(5060, 1, 0, "Nonqualified transactions are being rolled back. Estimated rollback completion: 100%.");
                }
                d.Access = mode;
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            if (p.Accept("AUTHORIZATION"))
            {
                p.Expect("ON"); p.Expect("DATABASE"); p.ExpectPunct("::");
                var name = p.Ident(); p.Expect("TO"); var login = p.Ident(); p.ExpectEnd();
                var d = Store.Find(name);
                if (d == null) throw new SqlError(15151, "Cannot find the database '" + name + "', because it does not exist or you do not have permission.");
                // Only sa and the configured login count as principals; SQL Server accepts any
                // existing login.
                if (!login.Equals("sa", StringComparison.OrdinalIgnoreCase) && !login.Equals(Settings.User, StringComparison.OrdinalIgnoreCase))
                    throw new SqlError(15151, "Cannot find the principal '" + login + "', because it does not exist or you do not have permission.");
                d.Owner = login;
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            if (p.Accept("INDEX"))
            {
                var iname = p.Ident(); p.Expect("ON");
                var parts = p.MultiName();
                string action = p.Ident().ToUpperInvariant();
                if (action != "REORGANIZE" && action != "REBUILD") throw p.Syntax();
                if (p.Accept("PARTITION")) { p.ExpectPunct("="); p.Number(); }
                if (p.Accept("WITH"))
                {
                    p.ExpectPunct("(");
                    do { p.Ident(); p.ExpectPunct("="); var v = p.Next(); if (v.Kind != Tk.Word && v.Kind != Tk.Num) throw p.Syntax(); } while (p.AcceptPunct(","));
                    p.ExpectPunct(")");
                }
                p.ExpectEnd();
                var d = Enterable(s, DbOf(s, parts));
                var t = d.FindTable(parts.Count >= 2 ? parts[parts.Count - 2] : "", parts.Last());
                if (t == null) throw new SqlError(1088, "Cannot find the object \"" + parts.Last() + "\" because it does not exist or you do not have permissions.");
                var ix = iname.Equals("ALL", StringComparison.OrdinalIgnoreCase) ? t.Indexes : t.Indexes.Where(x => x.Name.Equals(iname, StringComparison.OrdinalIgnoreCase)).ToList();
                if (ix.Count == 0) throw new SqlError(1088, "Cannot find index '" + iname + "'.");
                // Neither REORGANIZE nor REBUILD touches any rows: both only set the stored
                // fragmentation to zero.
                foreach (var x in ix) x.Fragmentation = 0;
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            throw p.Syntax();
        }

        static void Create(Session s, Parser p, TokenWriter tw)
        {
            p.Expect("CREATE");
            if (p.Accept("DATABASE"))
            {
                var name = p.Ident(); p.ExpectEnd();
                if (Store.Find(name) != null) throw new SqlError(1801, "Database '" + name + "' already exists. Choose a different database name.");
                var dir = Settings.DefaultData != "" ? Settings.DefaultData : Store.Dir;
                var logDir = Settings.DefaultLog != "" ? Settings.DefaultLog : dir;
                var d = new Database { Name = name, Owner = s.User };
                var model = Store.Find("model");
                if (model != null) d.Tables = model.Tables;
                d.Files.Add(new DbFile { Type = "D", LogicalName = name, PhysicalName = Path.Combine(dir, name + ".mdf") });
                d.Files.Add(new DbFile { Type = "L", LogicalName = name + "_log", PhysicalName = Path.Combine(logDir, name + "_log.ldf") });
                FilesFree(d, null);
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            if (p.Accept("TABLE"))
            {
                var parts = p.MultiName();
                var d = Enterable(s, DbOf(s, parts));
                var schema = parts.Count >= 2 && parts[parts.Count - 2] != "" ? parts[parts.Count - 2] : "dbo";
                if (d.FindTable(schema, parts.Last()) != null) throw new SqlError(2714, "There is already an object named '" + parts.Last() + "' in the database.");
                var t = new Table { Schema = schema, Name = parts.Last(), Cols = ColumnList(p) };
                p.ExpectEnd();
                d.Tables.Add(t);
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            p.Accept("UNIQUE");
            if (!p.Accept("CLUSTERED")) p.Accept("NONCLUSTERED");
            if (p.Accept("INDEX"))
            {
                var iname = p.Ident(); p.Expect("ON");
                var parts = p.MultiName();
                p.ExpectPunct("(");
                // The key columns are read and dropped, so the index keeps only its name, unlike
                // SQL Server, where the columns must exist and define the index.
                do { p.Ident(); if (!p.Accept("ASC")) p.Accept("DESC"); } while (p.AcceptPunct(","));
                p.ExpectPunct(")"); p.ExpectEnd();
                var d = Enterable(s, s.Db);
                var t = d.FindTable(parts.Count >= 2 ? parts[parts.Count - 2] : "", parts.Last());
                if (t == null) throw new SqlError(1088, "Cannot find the object \"" + parts.Last() + "\" because it does not exist or you do not have permissions.");
                if (t.Indexes.Any(x => x.Name.Equals(iname, StringComparison.OrdinalIgnoreCase)))
                    throw new SqlError(1913, "The operation failed because an index or statistics with name '" + iname + "' already exists on table '" + t.Name + "'.");
                t.Indexes.Add(new Index { Name = iname });
                Store.Save(d);
                tw.Done(-1, true);
                return;
            }
            throw p.Syntax();
        }

        static readonly string[] SystemDbs = { "master", "tempdb", "model", "msdb" };

        static void Drop(Session s, Parser p, TokenWriter tw)
        {
            p.Expect("DROP"); p.Expect("DATABASE");
            var name = p.Ident(); p.ExpectEnd();
            var d = Store.Find(name);
            if (d == null) throw new SqlError(3701, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.", 11);
            if (SystemDbs.Contains(d.Name.ToLowerInvariant())) throw new SqlError(3708, "Cannot drop the database '" + d.Name + "' because it is a system database.");
            if (InUseByOther(null, d.Name)) throw new SqlError(3702, "Cannot drop database \"" + d.Name + "\" because it is currently in use.");
            Store.Delete(d);
            tw.Done(-1, true);
        }

        /// <summary>A file of the database may not be one another database already uses (error 1834).</summary>
        static void FilesFree(Database d, string replacing)
        {
            foreach (var o in Store.All())
            {
                if (o.Name.Equals(replacing ?? "", StringComparison.OrdinalIgnoreCase)) continue;
                foreach (var f in d.Files)
                    if (o.Files.Any(x => x.PhysicalName.Equals(f.PhysicalName, StringComparison.OrdinalIgnoreCase)))
                        throw new SqlError(1834, "The file '" + f.PhysicalName + "' cannot be overwritten.  It is being used by database '" + o.Name + "'.");
            }
        }

        static void RaisError(Parser p, TokenWriter tw)
        {
            p.Expect("RAISERROR"); p.ExpectPunct("(");
            var msg = p.StrValue(); p.ExpectPunct(",");
            var sev = (byte)p.Number(); p.ExpectPunct(",");
            var state = (byte)p.Number();
            p.ExpectPunct(")");
            // The message goes out as written: no substitution arguments are taken, and WITH
            // options such as NOWAIT or LOG change nothing, as they do in SQL Server.
            if (p.Accept("WITH")) do p.Ident(); while (p.AcceptPunct(","));
            p.ExpectEnd();
            tw.Message(50000, state, sev, msg);
            tw.Done(-1, true);
        }

        // ---- BACKUP and RESTORE ----

        /// <summary>Reads "DISK = N'path'" or "VIRTUAL_DEVICE = N'name'"; true for a virtual device.</summary>
        static bool Device(Parser p, out string target)
        {
            bool vd = p.Accept("VIRTUAL_DEVICE");
            if (!vd) p.Expect("DISK");
            p.ExpectPunct("=");
            target = p.StrValue();
            return vd;
        }

        static SqlError DeviceError(string target, Exception e) =>
            new SqlError(3201, "Cannot open backup device '" + target + "'. Operating system error " +
                (e is FileNotFoundException ? "2(The system cannot find the file specified.)" : e is DirectoryNotFoundException ? "3(The system cannot find the path specified.)" : "5(" + e.Message + ")") + ".");

        /// <summary>
        /// The page count is derived from table and row counts rather than measured as in SQL
        /// Server: 8, plus one per table, plus one per 20 rows, so two tables of 45 rows each give
        /// 8 + 3 + 3 = 14.
        /// </summary>
        static long Pages(Database d) => 8 + d.Tables.Sum(t => 1 + t.Rows.Count / 20);

        /// <summary>The messages of a BACKUP or RESTORE (what) of the database as backup set number position.</summary>
        static void Processed(TokenWriter tw, Database d, int position, string what)
        {
            foreach (var f in d.Files)
                tw.Message(4035, 1, 0, "Processed " + (f.Type == "D" ? Pages(d) : 2) + " pages for database '" + d.Name + "', file '" + f.LogicalName + "' on file " + position + ".");
            // The time and rate in this 3014 message are fixed values, not measured ones.
            tw.Message(3014, 1, 0, what + " successfully processed " + (Pages(d) + 2) + " pages in 0.010 seconds (1.000 MB/sec).");
        }

        static void Backup(Session s, Parser p, TokenWriter tw)
        {
            try
            {
                // Only BACKUP DATABASE exists here; BACKUP LOG, which SQL Server supports, fails
                // at this Expect with a syntax error.
                p.Expect("BACKUP"); p.Expect("DATABASE");
                var name = p.Ident();
                p.Expect("TO");
                string target; bool vd = Device(p, out target);
                bool format = false, diff = false, copyOnly = false;
                if (p.Accept("WITH"))
                    do
                    {
                        var o = p.Ident().ToUpperInvariant();
                        switch (o)
                        {
                            // INIT and FORMAT both start a new device file holding only this set;
                            // in SQL Server INIT keeps the media header and only FORMAT writes a
                            // new one.
                            case "FORMAT": case "INIT": format = true; break;
                            case "DIFFERENTIAL": diff = true; break;
                            case "COPY_ONLY": copyOnly = true; break;
                            case "NOFORMAT": case "NOINIT": case "SKIP": case "NOSKIP": case "CHECKSUM": case "NO_CHECKSUM": case "NOUNLOAD": break;
                            // STATS is accepted without the percent-processed progress messages
                            // SQL Server sends.
                            case "STATS": if (p.AcceptPunct("=")) p.Number(); break;
                            // NAME and DESCRIPTION are read and discarded, so RESTORE HEADERONLY
                            // here always shows NULL for BackupName and BackupDescription.
                            case "NAME": case "DESCRIPTION": p.ExpectPunct("="); p.StrValue(); break;
                            default: throw new SqlError(155, "'" + o + "' is not a recognized BACKUP option.", 15);
                        }
                    } while (p.AcceptPunct(","));
                p.ExpectEnd();

                BackupSet set; Database d;
                lock (Lock)
                {
                    d = Store.Get(name);
                    if (d.Name.Equals("tempdb", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3147, "Backup and restore operations are not allowed on database tempdb.");
                    if (d.State == "RESTORING") throw new SqlError(927, "Database '" + d.Name + "' cannot be opened. It is in the middle of a restore.", 14);
                    if (diff && d.FullBackup == "")
                        throw new SqlError(3035, "Cannot perform a differential backup for database \"" + d.Name + "\", because a current database backup does not exist. Perform a full database backup by reissuing BACKUP DATABASE, omitting the WITH DIFFERENTIAL option.");
                    set = new BackupSet { Type = diff ? 5 : 1, Base = diff ? d.FullBackup : "", Server = Settings.ServerName, User = s.User, Device = vd ? 7 : 2, Db = d };
                    if (!vd)
                    {
                        var old = format ? null : ReadDevice(target, true);
                        if (old != null) set.Position = old.Max(x => x.Position) + 1;
                        set.Finish = DateTime.Now;
                        try
                        {
                            // The device file is text in this stub's own format, beginning with
                            // BackupSet.Magic, not the Microsoft Tape Format media SQL Server
                            // writes, so neither can read the other's backups.
                            if (old == null) File.WriteAllText(target, BackupSet.Magic + "\n" + set.Text());
                            else File.AppendAllText(target, set.Text());
                        }
                        catch (Exception e) when (e is IOException || e is UnauthorizedAccessException) { throw DeviceError(target, e); }
                    }
                }
                if (vd)
                    using (var st = Hooks.OpenDevice(target))
                    {
                        var bytes = Encoding.UTF8.GetBytes(BackupSet.Magic + "\n" + set.Text());
                        st.Write(bytes, 0, bytes.Length);
                        st.Flush();
                    }
                lock (Lock)
                    if (!diff && !copyOnly)
                    {
                        var now = Store.Get(d.Name);
                        now.FullBackup = set.Guid;
                        Store.Save(now);
                    }
                Processed(tw, d, set.Position, diff ? "BACKUP DATABASE WITH DIFFERENTIAL" : "BACKUP DATABASE");
                tw.Done(-1, true);
            }
            catch (SqlError e) { if (e.Number != 102 && e.Number != 155) e.Abort = "BACKUP DATABASE"; throw; }
        }

        /// <summary>The backup sets on a disk device; null when the file is missing and mayBeMissing.</summary>
        static List<BackupSet> ReadDevice(string target, bool mayBeMissing)
        {
            byte[] bytes;
            try { bytes = File.ReadAllBytes(target); }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                if (mayBeMissing && e is FileNotFoundException) return null;
                throw DeviceError(target, e);
            }
            return BackupSet.ReadMedia(bytes, target);
        }

        static List<BackupSet> ReadSets(bool vd, string target)
        {
            if (!vd) return ReadDevice(target, false);
            var ms = new MemoryStream();
            using (var st = Hooks.OpenDevice(target)) st.CopyTo(ms);
            return BackupSet.ReadMedia(ms.ToArray(), target);
        }

        static void Restore(Session s, Parser p, TokenWriter tw)
        {
            string what = "RESTORE DATABASE";
            try
            {
                p.Expect("RESTORE");
                if (p.IsWord("HEADERONLY") || p.IsWord("FILELISTONLY"))
                {
                    bool header = p.Next().Text.ToUpperInvariant() == "HEADERONLY";
                    what = header ? "RESTORE HEADERONLY" : "RESTORE FILELISTONLY";
                    p.Expect("FROM");
                    string target; bool vd = Device(p, out target);
                    int file = 0;
                    if (p.Accept("WITH")) { p.Expect("FILE"); p.ExpectPunct("="); file = (int)p.Number(); }
                    p.ExpectEnd();
                    var sets = ReadSets(vd, target);
                    var rs = new ResultSet();
                    if (header)
                    {
                        // HEADERONLY returns these 17 columns only, where SQL Server's result has
                        // many more; IsCopyOnly is also always false below, even for a COPY_ONLY
                        // backup.
                        rs.Cols = Cols("BackupName:nvarchar,BackupDescription:nvarchar,BackupType:int,ExpirationDate:datetime,Compressed:int,Position:int,DeviceType:int,UserName:nvarchar,ServerName:nvarchar,DatabaseName:nvarchar,DatabaseCreationDate:datetime,BackupSize:bigint,BackupStartDate:datetime,BackupFinishDate:datetime,BackupSetGUID:uniqueidentifier,DifferentialBaseGUID:uniqueidentifier,IsCopyOnly:bit");
                        foreach (var b in sets.Where(x => file == 0 || x.Position == file))
                            rs.Rows.Add(new object[] { null, null, b.Type, null, 0, b.Position, b.Device, b.User, b.Server, b.Db.Name, b.Db.Created, Pages(b.Db) * 8192, b.Start, b.Finish,
                                new Guid(b.Guid), b.Base == "" ? (object)null : new Guid(b.Base), false });
                    }
                    else
                    {
                        var b = Pick(sets, file == 0 ? 1 : file, target);
                        // FILELISTONLY likewise returns only seven columns, and MaxSize is one
                        // fixed value for every file.
                        rs.Cols = Cols("LogicalName:nvarchar,PhysicalName:nvarchar,Type:nvarchar,FileGroupName:nvarchar,Size:bigint,MaxSize:bigint,FileId:bigint");
                        int id = 1;
                        foreach (var f in b.Db.Files)
                            rs.Rows.Add(new object[] { f.LogicalName, f.PhysicalName, f.Type, f.Type == "D" ? "PRIMARY" : null, (f.Type == "D" ? Pages(b.Db) : 2) * 8192, 35184372080640L, (long)id++ });
                    }
                    tw.Table(rs); tw.Done(s.NoCount ? -1 : rs.Rows.Count, true);
                    return;
                }
                p.Expect("DATABASE");
                var name = p.Ident();
                string dev = null; bool isVd = false;
                if (p.Accept("FROM")) isVd = Device(p, out dev);
                bool recovery = true, replace = false; int fileNo = 1;
                var moves = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                if (p.Accept("WITH"))
                    do
                    {
                        var o = p.Ident().ToUpperInvariant();
                        switch (o)
                        {
                            case "RECOVERY": recovery = true; break;
                            case "NORECOVERY": recovery = false; break;
                            case "REPLACE": replace = true; break;
                            case "MOVE": var l = p.StrValue(); p.Expect("TO"); moves[l] = p.StrValue(); break;
                            case "FILE": p.ExpectPunct("="); fileNo = (int)p.Number(); break;
                            case "STATS": if (p.AcceptPunct("=")) p.Number(); break;
                            case "NOUNLOAD": case "CHECKSUM": case "NO_CHECKSUM": break;
                            default: throw new SqlError(155, "'" + o + "' is not a recognized RESTORE option.", 15);
                        }
                    } while (p.AcceptPunct(","));
                p.ExpectEnd();
                if (name.Equals("tempdb", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3147, "Backup and restore operations are not allowed on database tempdb.");
                if (name.Equals("master", StringComparison.OrdinalIgnoreCase)) throw new SqlError(3108, "To restore the master database, the server must be running in single-user mode. For information about starting in single-user mode, see \"How to: Start an Instance of SQL Server (sqlservr.exe)\" in Books Online.");

                if (dev == null)
                {
                    lock (Lock)
                    {
                        var d = Store.Get(name);
                        if (d.State != "RESTORING") throw new SqlError(3153, "The database is already fully recovered.");
                        if (recovery) { d.State = "ONLINE"; d.RestoreBase = ""; Store.Save(d); }
                    }
                    tw.Message(3014, 1, 0, "RESTORE DATABASE successfully processed 0 pages in 0.001 seconds (0.000 MB/sec).");
                    tw.Done(-1, true);
                    return;
                }

                var set = Pick(ReadSets(isVd, dev), fileNo, dev);
                Database nd;
                lock (Lock)
                {
                    var existing = Store.Find(name);
                    if (InUseByOther(null, name))
                        throw new SqlError(3101, "Exclusive access could not be obtained because the database is in use.");
                    bool full = set.Type == 1;
                    if (!full)
                    {
                        if (existing == null || existing.State != "RESTORING")
                            throw new SqlError(3117, "The log or differential backup cannot be restored because no files are ready to rollforward.");
                        if (existing.RestoreBase != set.Base)
                            throw new SqlError(3136, "This differential backup cannot be restored because the database has not been restored to the correct earlier state.");
                    }
                    else if (existing != null && !replace && existing.State != "RESTORING" && !existing.Name.Equals(set.Db.Name, StringComparison.OrdinalIgnoreCase))
                        throw new SqlError(3154, "The backup set holds a backup of a database other than the existing '" + existing.Name + "' database.");
                    foreach (var m in moves.Keys)
                        if (!set.Db.Files.Any(f => f.LogicalName.Equals(m, StringComparison.OrdinalIgnoreCase)))
                            throw new SqlError(3234, "Logical file '" + m + "' is not part of database '" + name + "'. Use RESTORE FILELISTONLY to list the logical file names.");
                    nd = set.Db.Copy();
                    nd.Name = existing?.Name ?? name;
                    nd.Id = existing?.Id ?? 0;
                    nd.Owner = existing?.Owner ?? s.User;
                    foreach (var f in nd.Files) { string to; if (moves.TryGetValue(f.LogicalName, out to)) f.PhysicalName = to; }
                    FilesFree(nd, nd.Name);
                    nd.State = recovery ? "ONLINE" : "RESTORING";
                    nd.RestoreBase = recovery ? "" : full ? set.Guid : existing.RestoreBase;
                    nd.FullBackup = full ? set.Guid : set.Base;
                    Store.Save(nd);
                }
                Processed(tw, nd, set.Position, "RESTORE DATABASE");
                tw.Done(-1, true);
            }
            catch (SqlError e) { if (e.Number != 102 && e.Number != 155) e.Abort = what; throw; }
        }

        static BackupSet Pick(List<BackupSet> sets, int file, string target)
        {
            var b = sets.FirstOrDefault(x => x.Position == file);
            if (b == null) throw new SqlError(4038, "Cannot find file ID " + file + " on device '" + target + "'.");
            return b;
        }

        static void ImplementVdi(Session s, Parser p, TokenWriter tw)
        {
            p.Expect("SELECT"); if (p.IsWord("dbo") || p.IsPunct(".", 1)) { p.Next(); p.ExpectPunct("."); }
            p.Ident(); p.ExpectPunct("(");
            var args = new List<string>();
            if (!p.IsPunct(")")) do args.Add(Convert.ToString(p.Expr()(c => { throw new SqlError(207, "Invalid column name '" + c + "'."); }), CultureInfo.InvariantCulture)); while (p.AcceptPunct(","));
            p.ExpectPunct(")"); p.ExpectEnd();
            if (args.Count != 13) throw new SqlError(313, "An insufficient number of arguments were supplied for the procedure or function dbo.IMPLEMENTVDI.");
            var rs = new ResultSet();
            rs.Cols.Add(new Col("", "int"));
            rs.Rows.Add(new object[] { Hooks.ImplementVdi(args.ToArray()) });
            tw.Table(rs); tw.Done(s.NoCount ? -1 : 1, true);
        }

        // ---- index maintenance ----

        static void Maintenance(Session s, string text, IDictionary<string, object> pars, TokenWriter tw)
        {
            var use = Regex.Match(text, @"^\s*USE\s+(\[(?:[^\]]|\]\])*\]|\w+)", I);
            var min = Regex.Match(text, @"avg_fragmentation_in_percent\s*>=\s*([0-9.]+)", I);
            var max = Regex.Match(text, @"IF\s+@frag\s*<\s*([0-9.]+)", I);
            if (!use.Success || !min.Success || !max.Success || !Regex.IsMatch(text, @"CREATE\s+TABLE\s+#MyTempTable", I))
                throw new SqlError(102, "Incorrect syntax near 'sys.dm_db_index_physical_stats'. (The SQL Server stand-in runs only the program's index-maintenance batch.)", 15);
            lock (Lock)
            {
                Statement(s, use.Value.Trim(), pars, tw);
                if (Regex.IsMatch(text, @"SET\s+NOCOUNT\s+ON", I)) s.NoCount = true;
                double lo = double.Parse(min.Groups[1].Value, CultureInfo.InvariantCulture), hi = double.Parse(max.Groups[1].Value, CultureInfo.InvariantCulture);
                var d = Enterable(s, s.Db);
                var rs = new ResultSet { Cols = Cols("icomm:nvarchar,iname:nvarchar,itab:nvarchar,itodo:nvarchar,ifrag:float") };
                Func<string, string> q = n => "[" + n.Replace("]", "]]") + "]";
                foreach (var t in d.Tables)
                    foreach (var x in t.Indexes.Where(x => x.Fragmentation >= lo))
                    {
                        bool reorg = x.Fragmentation < hi;
                        var cmd = "ALTER INDEX " + q(x.Name) + " ON " + q(t.Schema) + "." + q(t.Name) + (reorg ? " REORGANIZE" : " REBUILD WITH (SORT_IN_TEMPDB = ON)");
                        rs.Rows.Add(new object[] { cmd, q(x.Name), q(t.Name), reorg ? "REORGANIZE" : "REBUILD", x.Fragmentation });
                    }
                if (Regex.IsMatch(text, @"select\s+\*\s+FROM\s+#MyTempTable", I)) { tw.Table(rs); tw.Done(s.NoCount ? -1 : rs.Rows.Count, true); }
            }
        }

        // ---- tables ----

        static readonly Dictionary<string, string> TypeNames = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["int"] = "int", ["smallint"] = "int", ["tinyint"] = "int", ["bigint"] = "bigint",
            ["float"] = "float", ["real"] = "float", ["decimal"] = "float", ["numeric"] = "float", ["money"] = "float",
            ["bit"] = "bit", ["nvarchar"] = "nvarchar", ["varchar"] = "nvarchar", ["nchar"] = "nvarchar", ["char"] = "nvarchar",
            ["ntext"] = "nvarchar", ["text"] = "nvarchar", ["sysname"] = "nvarchar",
            ["datetime"] = "datetime", ["datetime2"] = "datetime", ["date"] = "datetime", ["smalldatetime"] = "datetime",
            ["uniqueidentifier"] = "uniqueidentifier",
        };

        /// <summary>Reads "(name type[(n)] [NOT NULL|NULL], ...)".</summary>
        public static List<Col> ColumnList(Parser p)
        {
            var cols = new List<Col>();
            p.ExpectPunct("(");
            do
            {
                var n = p.Ident(); var ty = p.Ident(); string t;
                // Types fold into seven kinds: decimal, numeric and money are kept as float
                // (double), losing the exact values SQL Server keeps, and smallint or tinyint take
                // any int value.
                if (!TypeNames.TryGetValue(ty, out t)) throw new SqlError(2715, "Column, parameter, or variable #" + (cols.Count + 1) + ": Cannot find data type " + ty + ".");
                // A length or precision is read but not enforced, so longer strings are stored
                // whole where SQL Server raises a truncation error.
                if (p.AcceptPunct("(")) { if (!p.Accept("MAX")) p.Number(); if (p.AcceptPunct(",")) p.Number(); p.ExpectPunct(")"); }
                // NOT NULL is read but not kept, so NULLs are later accepted in such columns; SQL
                // Server refuses them with error 515.
                if (p.Accept("NOT")) p.Expect("NULL"); else p.Accept("NULL");
                cols.Add(new Col(n, t));
            } while (p.AcceptPunct(","));
            p.ExpectPunct(")");
            return cols;
        }

        /// <summary>Columns from "name:type,name:type,...".</summary>
        static List<Col> Cols(string spec) => spec.Split(',').Select(c => new Col(c.Split(':')[0], c.Split(':')[1])).ToList();

        static object NoColumn(string c) { throw new SqlError(128, "The name \"" + c + "\" is not permitted in this context. Valid expressions are constants, constant expressions, and (in some contexts) variables. Column names are not permitted."); }

        /// <summary>Reads "(value, ...)" for the given columns.</summary>
        public static object[] ValueRow(Parser p, List<Col> cols)
        {
            p.ExpectPunct("(");
            var vals = new List<object>();
            do vals.Add(p.Expr()(NoColumn)); while (p.AcceptPunct(","));
            p.ExpectPunct(")");
            // Fewer values than columns also gives error 110 with this text; SQL Server reports
            // error 109 for that case.
            if (vals.Count != cols.Count) throw new SqlError(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.", 15);
            return vals.Select((v, i) => ToType(v, cols[i].Type)).ToArray();
        }

        public static object ToType(object v, string type)
        {
            if (v == null) return null;
            var inv = CultureInfo.InvariantCulture;
            try
            {
                switch (type)
                {
                    case "int": return v is string ? int.Parse(((string)v).Trim(), inv) : Convert.ToInt32(v, inv);
                    case "bigint": return v is string ? long.Parse(((string)v).Trim(), inv) : Convert.ToInt64(v, inv);
                    case "float": return v is string ? double.Parse(((string)v).Trim(), inv) : Convert.ToDouble(v, inv);
                    case "bit": return v is string ? ((string)v).Trim() == "1" || ((string)v).Trim().Equals("true", StringComparison.OrdinalIgnoreCase) : Convert.ToDouble(v, inv) != 0;
                    case "datetime": return v is DateTime ? v : DateTime.Parse(Convert.ToString(v, inv), inv);
                    case "uniqueidentifier": return v is Guid ? v : new Guid(Convert.ToString(v, inv));
                    default: return v is DateTime ? ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss.fff", inv) : Convert.ToString(v, inv);
                }
            }
            catch (Exception e) when (e is FormatException || e is InvalidCastException || e is OverflowException)
            {
                throw new SqlError(245, "Conversion failed when converting the value '" + v + "' to data type " + type + ".");
            }
        }

        static string TypeOf(object v) =>
            v is int ? "int" : v is long ? "bigint" : v is double ? "float" : v is bool ? "bit" : v is DateTime ? "datetime" : v is Guid ? "uniqueidentifier" : "nvarchar";

        /// <summary>The table a (multi-part) name refers to: a user table or one of the catalog views.</summary>
        static Table Resolve(Session s, List<string> parts, out Database owner)
        {
            string last = parts.Last().ToLowerInvariant(), schema = parts.Count >= 2 ? parts[parts.Count - 2].ToLowerInvariant() : "";
            string db = DbOf(s, parts);
            owner = null;
            var t = new Table { Name = parts.Last(), Schema = schema };
            if (last == "sysdatabases" && (schema == "" || schema == "dbo" || schema == "sys"))
            {
                t.Cols = Cols("name:nvarchar,dbid:int,sid:nvarchar,mode:int,status:int,crdate:datetime,filename:nvarchar");
                foreach (var d in Store.All())
                    t.Rows.Add(new object[] { d.Name, d.Id, null, 0, d.State == "RESTORING" ? 32 : 0, d.Created, d.Files.FirstOrDefault(f => f.Type == "D")?.PhysicalName });
                return t;
            }
            if (schema == "sys" && last == "databases")
            {
                // sys.databases has only these columns, and owner holds the login name; the SQL
                // Server view has no owner column, only owner_sid.
                t.Cols = Cols("name:nvarchar,database_id:int,create_date:datetime,user_access_desc:nvarchar,state_desc:nvarchar,owner:nvarchar");
                foreach (var d in Store.All()) t.Rows.Add(new object[] { d.Name, d.Id, d.Created, d.Access, d.State, d.Owner });
                return t;
            }
            if (schema == "sys" && (last == "master_files" || last == "database_files"))
            {
                t.Cols = Cols("database_id:int,file_id:int,type_desc:nvarchar,name:nvarchar,physical_name:nvarchar");
                foreach (var d in Store.All().Where(x => last == "master_files" || x.Name.Equals(db, StringComparison.OrdinalIgnoreCase)))
                {
                    int id = 1;
                    foreach (var f in d.Files) t.Rows.Add(new object[] { d.Id, id++, f.Type == "D" ? "ROWS" : "LOG", f.LogicalName, f.PhysicalName });
                }
                return t;
            }
            owner = Enterable(s, db);
            var ut = owner.FindTable(parts.Count >= 2 ? parts[parts.Count - 2] : "", parts.Last());
            if (ut == null) throw new SqlError(208, "Invalid object name '" + string.Join(".", parts) + "'.");
            return ut;
        }

        static Parser.Lookup RowLookup(Table t, object[] row) => c =>
        {
            int i = t.Cols.FindIndex(x => x.Name.Equals(c, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new SqlError(207, "Invalid column name '" + c + "'.");
            return row[i];
        };

        static readonly string[] Clauses = { "FROM", "WHERE", "ORDER", "INTO" };

        static void Select(Session s, Parser p, TokenWriter tw)
        {
            p.Expect("SELECT");
            int top = -1;
            if (p.Accept("TOP")) { bool par = p.AcceptPunct("("); top = (int)p.Number(); if (par) p.ExpectPunct(")"); }
            var items = new List<Tuple<Func<Parser.Lookup, object>, string, string>>(); // expression (null for *), column name, source column
            bool count = false;
            do
            {
                if (p.AcceptPunct("*")) { items.Add(Tuple.Create<Func<Parser.Lookup, object>, string, string>(null, "*", null)); continue; }
                if (p.IsWord("COUNT") && p.IsPunct("(", 1) && p.IsPunct("*", 2) && p.IsPunct(")", 3)) { for (int i = 0; i < 4; i++) p.Next(); count = true; }
                var e = count ? null : p.Expr();
                var src = count ? null : p.LastName;
                string alias = src ?? "";
                if (p.Accept("AS")) alias = p.Ident();
                else if ((p.Peek().Kind == Tk.Name || p.Peek().Kind == Tk.Word) && !Clauses.Any(c => p.IsWord(c))) alias = p.Ident();
                else if (p.Peek().Kind == Tk.Punct && p.Peek().Text == "=" && src != null) { p.Next(); e = p.Expr(); src = p.LastName; }
                items.Add(Tuple.Create(e, alias, src));
            } while (p.AcceptPunct(","));
            Table t = null; Database owner;
            // Only one table or view is read; a JOIN or subquery after the name fails at
            // ExpectEnd.
            if (p.Accept("FROM")) t = Resolve(s, p.MultiName(), out owner);
            Func<Parser.Lookup, bool> where = r => true;
            if (p.Accept("WHERE")) where = p.Cond();
            string orderBy = null; bool desc = false;
            // ORDER BY takes a single column name only, not a list, expressions or positions as
            // SQL Server does.
            if (p.Accept("ORDER")) { p.Expect("BY"); orderBy = p.Ident(); desc = p.Accept("DESC"); if (!desc) p.Accept("ASC"); }
            p.ExpectEnd();

            var rows = t == null ? new List<object[]> { new object[0] } : t.Rows.Where(r => where(RowLookup(t, r))).ToList();
            if (orderBy != null && t != null)
            {
                int oi = t.Cols.FindIndex(x => x.Name.Equals(orderBy, StringComparison.OrdinalIgnoreCase));
                if (oi < 0) throw new SqlError(207, "Invalid column name '" + orderBy + "'.");
                rows = (desc ? rows.OrderByDescending(r => r[oi], Comparer<object>.Create(CompareValues)) : rows.OrderBy(r => r[oi], Comparer<object>.Create(CompareValues))).ToList();
            }
            var rs = new ResultSet();
            if (count)
            {
                rs.Cols.Add(new Col(items[0].Item2, "int"));
                rs.Rows.Add(new object[] { rows.Count });
            }
            else
            {
                var outs = new List<Func<object[], object>>();
                foreach (var it in items)
                {
                    if (it.Item1 == null)
                    {
                        if (t == null) throw new SqlError(263, "Must specify table to select from.");
                        for (int i = 0; i < t.Cols.Count; i++) { int k = i; rs.Cols.Add(new Col(t.Cols[i].Name, t.Cols[i].Type)); outs.Add(r => r[k]); }
                        continue;
                    }
                    var e = it.Item1;
                    int si = t == null || it.Item3 == null ? -1 : t.Cols.FindIndex(x => x.Name.Equals(it.Item3, StringComparison.OrdinalIgnoreCase));
                    var first = rows.Count > 0 ? e(t == null ? NoColumn : RowLookup(t, rows[0])) : null;
                    // An expression's column type comes from its value in the first row, and is
                    // nvarchar when no row matches; SQL Server fixes the type from the expression
                    // itself.
                    rs.Cols.Add(new Col(it.Item2, si >= 0 ? t.Cols[si].Type : TypeOf(first)));
                    outs.Add(r => e(t == null ? NoColumn : RowLookup(t, r)));
                }
                if (top >= 0) rows = rows.Take(top).ToList();
                foreach (var r in rows) rs.Rows.Add(outs.Select(f => f(r)).ToArray());
            }
            tw.Table(rs);
            tw.Done(s.NoCount ? -1 : rs.Rows.Count, true);
        }

        static int CompareValues(object a, object b)
        {
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            // Strings compare ordinally without case, not by the database collation as in SQL
            // Server.
            if (a is string || b is string) return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.OrdinalIgnoreCase);
            return ((IComparable)a).CompareTo(Convert.ChangeType(b, a.GetType()));
        }

        static void Modify(Session s, Parser p, TokenWriter tw)
        {
            var verb = p.Next().Text.ToUpperInvariant();
            if (verb == "INSERT") p.Accept("INTO"); else if (verb == "DELETE") p.Accept("FROM");
            Database d;
            var parts = p.MultiName();
            var t = Resolve(s, parts, out d);
            if (d == null) throw new SqlError(4406, "Update or insert of view or function '" + string.Join(".", parts) + "' failed because it contains a derived or constant field.");
            int n = 0;
            if (verb == "INSERT")
            {
                var cols = t.Cols;
                if (p.AcceptPunct("("))
                {
                    var names = new List<string>();
                    do names.Add(p.Ident()); while (p.AcceptPunct(","));
                    p.ExpectPunct(")");
                    cols = names.Select(x => t.Cols.FirstOrDefault(c => c.Name.Equals(x, StringComparison.OrdinalIgnoreCase)) ?? throw new SqlError(207, "Invalid column name '" + x + "'.")).ToList();
                }
                p.Expect("VALUES");
                var add = new List<object[]>();
                do
                {
                    var vals = ValueRow(p, cols);
                    var row = new object[t.Cols.Count];
                    for (int i = 0; i < cols.Count; i++) row[t.Cols.IndexOf(cols[i])] = vals[i];
                    add.Add(row);
                } while (p.AcceptPunct(","));
                p.ExpectEnd();
                t.Rows.AddRange(add); n = add.Count;
            }
            else if (verb == "UPDATE")
            {
                p.Expect("SET");
                var sets = new List<Tuple<int, Func<Parser.Lookup, object>>>();
                do
                {
                    var c = p.Ident(); p.ExpectPunct("=");
                    int i = t.Cols.FindIndex(x => x.Name.Equals(c, StringComparison.OrdinalIgnoreCase));
                    if (i < 0) throw new SqlError(207, "Invalid column name '" + c + "'.");
                    sets.Add(Tuple.Create(i, p.Expr()));
                } while (p.AcceptPunct(","));
                Func<Parser.Lookup, bool> where = r => true;
                if (p.Accept("WHERE")) where = p.Cond();
                p.ExpectEnd();
                foreach (var r in t.Rows.Where(r => where(RowLookup(t, r))).ToList())
                {
                    var vals = sets.Select(x => ToType(x.Item2(RowLookup(t, r)), t.Cols[x.Item1].Type)).ToList();
                    for (int i = 0; i < sets.Count; i++) r[sets[i].Item1] = vals[i];
                    n++;
                }
            }
            else
            {
                Func<Parser.Lookup, bool> where = r => true;
                if (p.Accept("WHERE")) where = p.Cond();
                p.ExpectEnd();
                n = t.Rows.RemoveAll(r => where(RowLookup(t, r)));
            }
            Store.Save(d);
            tw.Done(s.NoCount ? -1 : n, true, (ushort)(verb == "INSERT" ? 0xC3 : verb == "DELETE" ? 0xC4 : 0xC5));
        }
    }
}
