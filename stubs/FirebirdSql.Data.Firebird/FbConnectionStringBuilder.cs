// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): the connection string
// builder keeps the old keys; FbConnection and the services map them when they hand them on.
using System;
using System.Data.Common;

namespace FirebirdSql.Data.Firebird
{
    public enum FbServerType { Default = 0, Embedded = 1 }

    public sealed class FbConnectionStringBuilder : DbConnectionStringBuilder
    {
        public FbConnectionStringBuilder() { }
        public FbConnectionStringBuilder(string connectionString) { ConnectionString = connectionString; }

        public string Database { get => Get("Database"); set => this["Database"] = value; }
        public string UserID { get => Get("User"); set => this["User"] = value; }
        public string Password { get => Get("Password"); set => this["Password"] = value; }
        public int Dialect { get => int.TryParse(Get("Dialect"), out var d) ? d : 3; set => this["Dialect"] = value; }
        public FbServerType ServerType
        {
            get => Enum.TryParse(Get("ServerType"), true, out FbServerType t) ? t : FbServerType.Default;
            set => this["ServerType"] = value.ToString();
        }

        string Get(string key) => TryGetValue(key, out var v) ? Convert.ToString(v) : null;
    }
}
