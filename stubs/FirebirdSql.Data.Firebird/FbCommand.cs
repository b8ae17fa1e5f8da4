// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): FbCommand, handing
// each execution on to a FirebirdClient command built from this one's text, type and parameters.
using System;
using System.Data;
using System.Data.Common;
using R = FirebirdSql.Data.FirebirdClient;

namespace FirebirdSql.Data.Firebird
{
    public sealed class FbCommand : DbCommand
    {
        readonly R.FbCommand inner = new R.FbCommand();
        readonly FbParameterCollection parameters = new FbParameterCollection();
        FbConnection conn;
        FbTransaction tx;
        bool? lastSet;

        public FbCommand() { }
        public FbCommand(string cmdText) { CommandText = cmdText; }
        public FbCommand(string cmdText, FbConnection connection) { CommandText = cmdText; conn = connection; }
        public FbCommand(string cmdText, FbConnection connection, FbTransaction transaction) : this(cmdText, connection) { tx = transaction; }

        public override string CommandText { get; set; }
        public override int CommandTimeout { get => inner.CommandTimeout; set => inner.CommandTimeout = value; }
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

        public new FbConnection Connection { get => conn; set => conn = value; }
        protected override DbConnection DbConnection { get => conn; set => conn = (FbConnection)value; }
        public new FbTransaction Transaction { get => tx; set => tx = value; }
        protected override DbTransaction DbTransaction { get => tx; set => tx = (FbTransaction)value; }
        public new FbParameterCollection Parameters => parameters;
        protected override DbParameterCollection DbParameterCollection => parameters;

        public new FbParameter CreateParameter() => new FbParameter();
        protected override DbParameter CreateDbParameter() => CreateParameter();

        // Brings the FirebirdClient command up to date; output values come back after the call.
        // A procedure runs as SELECT * FROM for a reader and as EXECUTE PROCEDURE otherwise, so a
        // statement prepared for the other use is dropped.
        R.FbCommand Ready(bool returnsSet)
        {
            if (CommandType == CommandType.StoredProcedure && lastSet != returnsSet) inner.CommandText = "";
            lastSet = returnsSet;
            if (inner.Connection != conn?.Inner) inner.Connection = conn?.Inner;
            if (inner.Transaction != tx?.Inner) inner.Transaction = tx?.Inner;
            inner.CommandType = CommandType;
            if (inner.CommandText != CommandText) inner.CommandText = CommandText;
            inner.Parameters.Clear();
            foreach (FbParameter p in parameters) inner.Parameters.Add(p.ToInner());
            return inner;
        }
        void After() { for (int i = 0; i < parameters.Count; i++) parameters[i].FromInner(inner.Parameters[i]); }

        public override int ExecuteNonQuery() { var n = Ready(false).ExecuteNonQuery(); After(); return n; }
        public override object ExecuteScalar() { var v = Ready(false).ExecuteScalar(); After(); return v; }
        public new FbDataReader ExecuteReader() => ExecuteReader(CommandBehavior.Default);
        public new FbDataReader ExecuteReader(CommandBehavior behavior) => new FbDataReader(Ready(true).ExecuteReader(behavior));
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => ExecuteReader(behavior);

        public override void Prepare() => Ready(false).Prepare();
        public override void Cancel() => inner.Cancel();
        protected override void Dispose(bool disposing)
        {
            if (disposing) inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
