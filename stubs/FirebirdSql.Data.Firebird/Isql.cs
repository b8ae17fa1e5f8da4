// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird.Isql): FbScript reads a
// script file and splits it into statements; FbBatchExecution runs them through FirebirdClient's
// script runner, which commits after each one.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using R = FirebirdSql.Data.Isql;

namespace FirebirdSql.Data.Firebird.Isql
{
    public sealed class FbScript
    {
        readonly string text;
        public FbScript(string fileName) { text = File.ReadAllText(Map.FilePath(fileName)); }

        public List<string> Results { get; } = new List<string>();

        public int Parse()
        {
            var s = new R.FbScript(text);
            s.Parse();
            Results.Clear();
            Results.AddRange(s.Results.Select(st => st.Text));
            return Results.Count;
        }
    }

    public sealed class FbBatchExecution
    {
        const string Term = "#~#";
        readonly FbConnection conn;
        public FbBatchExecution(FbConnection connection) { conn = connection; }

        public List<string> SqlStatements { get; } = new List<string>();

        public void Execute()
        {
            // One terminator that no statement holds, so each statement parses back whole.
            var sb = new StringBuilder("SET TERM " + Term + " ;\n");
            foreach (var st in SqlStatements) sb.Append(st).Append('\n').Append(Term).Append('\n');
            var script = new R.FbScript(sb.ToString());
            script.Parse();
            var batch = new R.FbBatchExecution(conn.Inner);
            batch.AppendSqlStatements(script);
            batch.Execute(true);
        }
    }
}
