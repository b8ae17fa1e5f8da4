// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): FbDataAdapter and
// FbCommandBuilder, built on ADO.NET's own adapter and builder over this assembly's FbCommand.
using System.Data;
using System.Data.Common;

namespace FirebirdSql.Data.Firebird
{
    public sealed class FbDataAdapter : DbDataAdapter
    {
        public FbDataAdapter() { }
        public FbDataAdapter(FbCommand selectCommand) { SelectCommand = selectCommand; }
        public FbDataAdapter(string selectCommandText, FbConnection selectConnection) { SelectCommand = new FbCommand(selectCommandText, selectConnection); }
        public FbDataAdapter(string selectCommandText, string selectConnectionString) : this(selectCommandText, new FbConnection(selectConnectionString)) { }

        public new FbCommand SelectCommand { get => (FbCommand)base.SelectCommand; set => base.SelectCommand = value; }
        public new FbCommand InsertCommand { get => (FbCommand)base.InsertCommand; set => base.InsertCommand = value; }
        public new FbCommand UpdateCommand { get => (FbCommand)base.UpdateCommand; set => base.UpdateCommand = value; }
        public new FbCommand DeleteCommand { get => (FbCommand)base.DeleteCommand; set => base.DeleteCommand = value; }

        /// <summary>
        /// RowUpdating is internal and there is no RowUpdated event, so callers cannot subscribe to
        /// either, unlike the provider's public RowUpdating and RowUpdated events.
        /// </summary>
        internal event System.EventHandler<RowUpdatingEventArgs> RowUpdating;
        protected override void OnRowUpdating(RowUpdatingEventArgs value) => RowUpdating?.Invoke(this, value);
    }

    public sealed class FbCommandBuilder : DbCommandBuilder
    {
        public FbCommandBuilder() { QuotePrefix = "\""; QuoteSuffix = "\""; }
        public FbCommandBuilder(FbDataAdapter adapter) : this() { DataAdapter = adapter; }

        /// <summary>
        /// The body is empty, so generated parameters take no type from the schema row and each
        /// goes by its value when the command runs. The provider instead sets each parameter's type
        /// from its column.
        /// </summary>
        protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause) { }
        protected override string GetParameterName(int parameterOrdinal) => "@p" + parameterOrdinal;
        protected override string GetParameterName(string parameterName) => "@" + parameterName;
        protected override string GetParameterPlaceholder(int parameterOrdinal) => "@p" + parameterOrdinal;
        protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
        {
            var a = (FbDataAdapter)adapter;
            if (a == DataAdapter) a.RowUpdating -= Updating; else a.RowUpdating += Updating;
        }
        void Updating(object sender, RowUpdatingEventArgs e) => RowUpdatingHandler(e);
    }
}
