// Stand-in for WMI's System.Management.ManagementObject: answers the program's
// "win32_logicaldisk.deviceid='X'" objects from this machine's drives (System.IO.DriveInfo).
using System.Collections.Generic;
using System.IO;

namespace System.Management
{
    public class ManagementObject : IDisposable
    {
        readonly string path;
        Dictionary<string, object> props;

        public ManagementObject(string path) { this.path = path; }

        // Reads the object's properties; throws when no such object exists.
        public void Get()
        {
            int dot = path.IndexOf('.'), eq = path.IndexOf('=');
            if (dot < 0 || eq < dot || !path.Substring(0, dot).Equals("win32_logicaldisk", StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Not found: " + path);
            string id = path.Substring(eq + 1).Trim().Trim('\'', '"');
            var d = FindDrive(id) ?? throw new ArgumentException("Not found: " + path);
            bool ready = d.IsReady;
            props = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
            {
                ["DeviceID"] = d.Name,
                ["DriveType"] = DriveTypeCode(d.DriveType),
                ["FreeSpace"] = ready ? (ulong)d.AvailableFreeSpace : 0UL,
                ["Size"] = ready ? (ulong)d.TotalSize : 0UL,
                ["VolumeName"] = ready ? d.VolumeLabel : "",
                ["FileSystem"] = ready ? d.DriveFormat : "",
            };
        }

        // Nothing is held open here; the properties read are let go.
        public void Dispose() { props = null; }

        public object this[string propertyName]
        {
            get
            {
                if (props == null) Get();
                return props.TryGetValue(propertyName, out var v) ? v : null;
            }
        }

        // The drive named by id ("C:"), or else the drive that holds id as a path (the program
        // passes the first two characters of a path: "/t" of "/tmp/" lies on "/").
        static DriveInfo FindDrive(string id)
        {
            string p = id.Replace('\\', '/');
            DriveInfo best = null;
            foreach (var d in DriveInfo.GetDrives())
            {
                string n = d.Name.Replace('\\', '/').TrimEnd('/');
                if (string.Equals(n, p.TrimEnd('/'), StringComparison.OrdinalIgnoreCase)) return d;
                if ((n == "" && p.StartsWith("/")) || p.StartsWith(n + "/"))
                    if (best == null || best.Name.Length < d.Name.Length) best = d;
            }
            return best;
        }

        // Win32_LogicalDisk.DriveType codes.
        static uint DriveTypeCode(DriveType t)
        {
            switch (t)
            {
                case DriveType.NoRootDirectory: return 1;
                case DriveType.Removable: return 2;
                case DriveType.Fixed: return 3;
                case DriveType.Network: return 4;
                case DriveType.CDRom: return 5;
                case DriveType.Ram: return 6;
                default: return 0;
            }
        }
    }
}
