// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): FbConnection and
// FbTransaction, handing every call on to FirebirdClient's.
using System.Data;
using System.Data.Common;
using R = FirebirdSql.Data.FirebirdClient;

namespace FirebirdSql.Data.Firebird
{
    public sealed class FbConnection : DbConnection
    {
        internal readonly R.FbConnection Inner = new R.FbConnection();
        string cs;

        public FbConnection() { Inner.StateChange += (s, e) => OnStateChange(e); }
        public FbConnection(string connectionString) : this() { ConnectionString = connectionString; }

        public override string ConnectionString
        {
            get => cs;
            // ConnectionString gives back the string exactly as set. The inner connection, though,
            // gets the string as rewritten by Map: file paths are adjusted, a missing data source
            // becomes localhost, and a missing password comes from ISC_PASSWORD. The provider
            // passes its connection string on unchanged.
            set { cs = value; Inner.ConnectionString = Map.ConnectionString(value); }
        }
        public override string Database => Inner.Database;
        public override string DataSource => Inner.DataSource;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);
        public override void Open() => Inner.Open();
        public override void Close() => Inner.Close();

        public new FbTransaction BeginTransaction() => new FbTransaction(this, Inner.BeginTransaction());
        public new FbTransaction BeginTransaction(IsolationLevel level) => new FbTransaction(this, Inner.BeginTransaction(level));
        protected override DbTransaction BeginDbTransaction(IsolationLevel level) => BeginTransaction(level);
        public new FbCommand CreateCommand() => new FbCommand(null, this);
        protected override DbCommand CreateDbCommand() => CreateCommand();

        public static void CreateDatabase(string connectionString) => R.FbConnection.CreateDatabase(Map.ConnectionString(connectionString));
        public static void ClearAllPools() => R.FbConnection.ClearAllPools();
        public static void ClearPool(FbConnection connection) => R.FbConnection.ClearPool(connection.Inner);

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    public sealed class FbTransaction : DbTransaction
    {
        internal readonly R.FbTransaction Inner;
        readonly FbConnection conn;
        internal FbTransaction(FbConnection c, R.FbTransaction t) { conn = c; Inner = t; }

        public new FbConnection Connection => conn;
        protected override DbConnection DbConnection => conn;
        public override IsolationLevel IsolationLevel => Inner.IsolationLevel;
        public override void Commit() => Inner.Commit();
        public override void Rollback() => Inner.Rollback();
        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// None of the calls in these stubs wrap a failure in this type. Errors therefore arrive as
    /// FirebirdClient's own FbException, which a catch of this class does not see, unlike the
    /// provider, which throws its own FbException.
    /// </summary>
    public sealed class FbException : DbException
    {
        public FbException(string message, System.Exception inner) : base(message, inner) { }
    }
}
