// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird): FbParameter, its
// collection and FbDbType; each parameter becomes a FirebirdClient parameter when its command runs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using R = FirebirdSql.Data.FirebirdClient;

namespace FirebirdSql.Data.Firebird
{
    public enum FbDbType
    {
        Array = R.FbDbType.Array, BigInt = R.FbDbType.BigInt, Binary = R.FbDbType.Binary, Char = R.FbDbType.Char,
        Date = R.FbDbType.Date, Decimal = R.FbDbType.Decimal, Double = R.FbDbType.Double, Float = R.FbDbType.Float,
        Guid = R.FbDbType.Guid, Integer = R.FbDbType.Integer, Numeric = R.FbDbType.Numeric, SmallInt = R.FbDbType.SmallInt,
        Text = R.FbDbType.Text, Time = R.FbDbType.Time, TimeStamp = R.FbDbType.TimeStamp, VarChar = R.FbDbType.VarChar,
    }

    public sealed class FbParameter : DbParameter
    {
        FbDbType? fbType;
        DbType? dbType;

        public FbParameter() { }
        public FbParameter(string parameterName, object value) { ParameterName = parameterName; Value = value; }
        public FbParameter(string parameterName, FbDbType fbType) { ParameterName = parameterName; this.fbType = fbType; }

        /// <summary>
        /// An unset type reads as VarChar here whatever Value holds, and DbType reads as Object,
        /// unlike the provider, which infers both from Value.
        /// </summary>
        public FbDbType FbDbType { get => fbType ?? FbDbType.VarChar; set => fbType = value; }
        public override DbType DbType { get => dbType ?? DbType.Object; set => dbType = value; }
        public override void ResetDbType() { dbType = null; fbType = null; }
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get; set; }
        public override int Size { get; set; }
        public override string SourceColumn { get; set; }
        public override bool SourceColumnNullMapping { get; set; }
        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
        public override object Value { get; set; }

        internal R.FbParameter ToInner()
        {
            var p = new R.FbParameter { ParameterName = ParameterName, Direction = Direction, Size = Size };
            // A typed parameter with no value (Add(name, FbDbType)) is sent as NULL.
            if (Value != null && fbType.HasValue) p.FbDbType = (R.FbDbType)fbType.Value;
            else if (Value != null && dbType.HasValue) p.DbType = dbType.Value;
            p.Value = Value ?? DBNull.Value;
            return p;
        }
        internal void FromInner(R.FbParameter p)
        {
            if (Direction != ParameterDirection.Input) Value = p.Value;
        }
    }

    public sealed class FbParameterCollection : DbParameterCollection
    {
        readonly List<FbParameter> list = new List<FbParameter>();

        public FbParameter Add(FbParameter value) { list.Add(value); return value; }
        public FbParameter Add(string parameterName, object value) => Add(new FbParameter(parameterName, value));
        public FbParameter Add(string parameterName, FbDbType type) => Add(new FbParameter(parameterName, type));
        public FbParameter AddWithValue(string parameterName, object value) => Add(parameterName, value);
        public new FbParameter this[int index] { get => list[index]; set => list[index] = value; }
        public new FbParameter this[string name] { get => list[IndexOf(name)]; set => list[IndexOf(name)] = value; }

        public override int Add(object value) { list.Add((FbParameter)value); return list.Count - 1; }
        public override void AddRange(Array values) { foreach (FbParameter p in values) list.Add(p); }
        public override void Clear() => list.Clear();
        public override bool Contains(object value) => list.Contains(value as FbParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)list).CopyTo(array, index);
        public override int Count => list.Count;
        public override IEnumerator GetEnumerator() => list.GetEnumerator();
        public override int IndexOf(object value) => list.IndexOf(value as FbParameter);
        public override int IndexOf(string parameterName) =>
            list.FindIndex(p => string.Equals(Bare(p.ParameterName), Bare(parameterName), StringComparison.OrdinalIgnoreCase));
        static string Bare(string n) => (n ?? "").TrimStart('@');
        public override void Insert(int index, object value) => list.Insert(index, (FbParameter)value);
        public override void Remove(object value) => list.Remove(value as FbParameter);
        public override void RemoveAt(int index) => list.RemoveAt(index);
        public override void RemoveAt(string parameterName) => list.RemoveAt(IndexOf(parameterName));
        public override object SyncRoot => ((ICollection)list).SyncRoot;
        protected override DbParameter GetParameter(int index) => list[index];
        protected override DbParameter GetParameter(string parameterName) => list[IndexOf(parameterName)];
        protected override void SetParameter(int index, DbParameter value) => list[index] = (FbParameter)value;
        protected override void SetParameter(string parameterName, DbParameter value) => list[IndexOf(parameterName)] = (FbParameter)value;
    }
}
