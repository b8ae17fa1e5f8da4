// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): turns the connection
// strings and file paths the code writes into ones FirebirdClient and this machine's server accept.
using System;
using System.Data.Common;
using System.IO;
using System.Linq;

namespace FirebirdSql.Data.Firebird
{
    internal static class Map
    {
        // "Local Server=<machine>" and "ServerType=Embedded" both mean this machine's server.
        public static string ConnectionString(string cs)
        {
            if (string.IsNullOrEmpty(cs)) return cs;
            var b = new DbConnectionStringBuilder { ConnectionString = cs };
            var outp = new DbConnectionStringBuilder();
            foreach (string key in b.Keys)
            {
                string k = key.ToLowerInvariant(), v = Convert.ToString(b[key]);
                if (k == "local server" || k == "servertype" || k == "server type") continue;
                if (k == "database" || k == "initial catalog") v = FilePath(v);
                outp[key] = v;
            }
            if (!outp.ContainsKey("data source") && !outp.ContainsKey("datasource") && !outp.ContainsKey("server"))
                outp["DataSource"] = "localhost";
            // No password given: Firebird's client library takes ISC_PASSWORD from the environment.
            if (!outp.ContainsKey("password") || string.IsNullOrEmpty(Convert.ToString(outp["password"])))
                outp["Password"] = Environment.GetEnvironmentVariable("ISC_PASSWORD") ?? "";
            return outp.ConnectionString;
        }

        // A Windows-style path as the server must see it here: '/' separators and the case the
        // files really have (the code writes "Tab" and "tab" for one folder).
        public static string FilePath(string p)
        {
            if (string.IsNullOrEmpty(p) || Path.DirectorySeparatorChar != '/') return p;
            p = p.Replace('\\', '/');
            if (!p.StartsWith("/")) return p;
            string cur = "/";
            foreach (var part in p.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string next = Path.Combine(cur, part);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(cur))
                    next = Directory.EnumerateFileSystemEntries(cur)
                        .FirstOrDefault(e => string.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)) ?? next;
                cur = next;
            }
            return cur;
        }
    }
}
