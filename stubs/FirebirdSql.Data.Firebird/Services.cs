// Stand-in for the old Firebird ADO.NET provider (FirebirdSql.Data.Firebird.Services): backup and
// restore through FirebirdClient's services, with the old connection strings and paths mapped.
using System;
using System.Collections;
using System.Collections.Generic;
using R = FirebirdSql.Data.Services;

namespace FirebirdSql.Data.Firebird.Services
{
    [Flags]
    public enum FbBackupFlags { IgnoreChecksums = R.FbBackupFlags.IgnoreChecksums, IgnoreLimbo = R.FbBackupFlags.IgnoreLimbo, MetaDataOnly = R.FbBackupFlags.MetaDataOnly, NoGarbageCollect = R.FbBackupFlags.NoGarbageCollect }

    [Flags]
    public enum FbRestoreFlags { DeactivateIndexes = R.FbRestoreFlags.DeactivateIndexes, Replace = R.FbRestoreFlags.Replace, Create = R.FbRestoreFlags.Create }

    public sealed class ServiceOutputEventArgs : EventArgs
    {
        public ServiceOutputEventArgs(string message) { Message = message; }
        public string Message { get; }
    }

    public sealed class FbBackupFile
    {
        public FbBackupFile(string fileName, int backupLength) { BackupFile = fileName; BackupLength = backupLength; }
        public string BackupFile { get; set; }
        public int BackupLength { get; set; }
    }

    public sealed class FbBackupFileCollection : List<FbBackupFile>
    {
        public void AddRange(IEnumerable files) { foreach (FbBackupFile f in files) Add(f); }

        internal void CopyTo(R.FbBackupFileCollection target)
        {
            foreach (var f in this) target.Add(new R.FbBackupFile(Map.FilePath(f.BackupFile), f.BackupLength));
        }
    }

    public sealed class FbBackup
    {
        public string ConnectionString { get; set; }
        public bool Verbose { get; set; }
        public FbBackupFlags Options { get; set; }
        public FbBackupFileCollection BackupFiles { get; } = new FbBackupFileCollection();
        public event EventHandler<ServiceOutputEventArgs> ServiceOutput;

        public void Execute()
        {
            // The connection string and, in CopyTo, each backup file path go through Map before
            // FirebirdClient sees them, while the provider passes them as given.
            var b = new R.FbBackup(Map.ConnectionString(ConnectionString)) { Verbose = Verbose, Options = (R.FbBackupFlags)Options };
            BackupFiles.CopyTo(b.BackupFiles);
            b.ServiceOutput += (s, e) => ServiceOutput?.Invoke(this, new ServiceOutputEventArgs(e.Message));
            b.Execute();
        }
    }

    public sealed class FbRestore
    {
        public string ConnectionString { get; set; }
        public bool Verbose { get; set; }
        public FbRestoreFlags Options { get; set; }
        public int PageSize { get; set; } = 4096;
        public FbBackupFileCollection BackupFiles { get; } = new FbBackupFileCollection();
        public event EventHandler<ServiceOutputEventArgs> ServiceOutput;

        public void Execute()
        {
            var r = new R.FbRestore(Map.ConnectionString(ConnectionString)) { Verbose = Verbose, Options = (R.FbRestoreFlags)Options, PageSize = PageSize };
            BackupFiles.CopyTo(r.BackupFiles);
            r.ServiceOutput += (s, e) => ServiceOutput?.Invoke(this, new ServiceOutputEventArgs(e.Message));
            r.Execute();
        }
    }
}
