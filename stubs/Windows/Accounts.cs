// Stand-in for the Win32 account calls that the program declares in Common (advapi32
// LookupAccountName and ConvertSidToStringSid, kernel32 LocalFree) and for user32 LockWindowUpdate.
// This machine has no Windows accounts: a name is looked up among its own users (/etc/passwd) and
// given a stable SID of the Windows form S-1-5-21-<a>-<b>-<c>-<uid>, where a, b and c come from
// this machine's id, so one user gets the same SID on every call and run.
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;

namespace Pelvera.Windows.Stubs
{
    public static class Accounts
    {
        public const int SidTypeUser = 1;

        private const int ERROR_INSUFFICIENT_BUFFER = 122;
        private const int ERROR_NONE_MAPPED = 1332;
        private const int ERROR_INVALID_SID = 1337;

        // Revision 1, 5 sub-authorities (21, a, b, c, uid) under the NT authority (5).
        private const int SidLength = 8 + 4 * 5;

        /// <summary>
        /// The two-call form of LookupAccountName: with a buffer too small for the SID or the
        /// domain name it returns false, sets the sizes needed and leaves last error 122. The
        /// account may be "user", "domain\user" (domain being this machine's name, its user
        /// domain name or ".") or "user@domain".
        /// </summary>
        public static bool LookupAccountName(string systemName, string accountName, byte[] sid, ref uint cbSid,
                                             StringBuilder referencedDomainName, ref uint cchReferencedDomainName,
                                             ref int peUse)
        {
            string domain = Environment.MachineName;
            int uid;
            if (!TryFindUser(accountName, out uid))
            {
                SetLastError(ERROR_NONE_MAPPED);
                return false;
            }

            if (sid == null || cbSid < SidLength || sid.Length < SidLength ||
                referencedDomainName == null || cchReferencedDomainName < domain.Length + 1)
            {
                cbSid = SidLength;
                cchReferencedDomainName = (uint)(domain.Length + 1);
                SetLastError(ERROR_INSUFFICIENT_BUFFER);
                return false;
            }

            byte[] built = BuildSid(uid);
            Array.Copy(built, sid, built.Length);
            cbSid = SidLength;
            referencedDomainName.Length = 0;
            referencedDomainName.Append(domain);
            cchReferencedDomainName = (uint)domain.Length;
            peUse = SidTypeUser;
            SetLastError(0);
            return true;
        }

        /// <summary>
        /// Writes the string form of a binary SID into memory that the caller frees with LocalFree;
        /// read it back with Marshal.PtrToStringAuto.
        /// </summary>
        public static bool ConvertSidToStringSid(byte[] sid, ref IntPtr stringSid)
        {
            string text = SidToString(sid);
            if (text == null)
            {
                stringSid = IntPtr.Zero;
                SetLastError(ERROR_INVALID_SID);
                return false;
            }
            stringSid = Marshal.StringToHGlobalAuto(text);
            return true;
        }

        public static IntPtr LocalFree(IntPtr memory)
        {
            if (memory != IntPtr.Zero)
            {
                Marshal.FreeHGlobal(memory);
            }
            return IntPtr.Zero;
        }

        /// <summary>Window redraw is not held back here; the call succeeds.</summary>
        public static bool LockWindowUpdate(int windowHandle)
        {
            return true;
        }

        /// <summary>The string form of a binary SID, or null when the bytes are no SID.</summary>
        public static string SidToString(byte[] sid)
        {
            if (sid == null || sid.Length < 8 || sid[0] != 1)
            {
                return null;
            }
            int count = sid[1];
            if (sid.Length < 8 + 4 * count)
            {
                return null;
            }
            long authority = 0;
            for (int i = 2; i < 8; i++)
            {
                authority = (authority << 8) | sid[i];
            }
            StringBuilder text = new StringBuilder("S-1-");
            text.Append(authority);
            for (int i = 0; i < count; i++)
            {
                text.Append('-').Append(BitConverter.ToUInt32(sid, 8 + 4 * i));
            }
            return text.ToString();
        }

        private static byte[] BuildSid(int uid)
        {
            uint[] machine = MachinePart();
            uint[] subAuthorities = { 21, machine[0], machine[1], machine[2], (uint)uid };
            byte[] sid = new byte[SidLength];
            sid[0] = 1;
            sid[1] = (byte)subAuthorities.Length;
            sid[7] = 5;
            for (int i = 0; i < subAuthorities.Length; i++)
            {
                // Sub-authorities are little-endian, as Windows stores them.
                sid[8 + 4 * i] = (byte)subAuthorities[i];
                sid[9 + 4 * i] = (byte)(subAuthorities[i] >> 8);
                sid[10 + 4 * i] = (byte)(subAuthorities[i] >> 16);
                sid[11 + 4 * i] = (byte)(subAuthorities[i] >> 24);
            }
            return sid;
        }

        /// <summary>Three numbers from this machine's id (its host name when it has none).</summary>
        private static uint[] MachinePart()
        {
            string id = null;
            foreach (string path in new[] { "/etc/machine-id", "/var/lib/dbus/machine-id" })
            {
                try
                {
                    if (File.Exists(path))
                    {
                        id = File.ReadAllText(path).Trim();
                        if (id.Length > 0) break;
                    }
                }
                catch (IOException) { }
                catch (UnauthorizedAccessException) { }
            }
            if (string.IsNullOrEmpty(id))
            {
                id = Environment.MachineName;
            }
            byte[] hash;
            using (SHA256 sha = SHA256.Create())
            {
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(id));
            }
            return new[] { BitConverter.ToUInt32(hash, 0), BitConverter.ToUInt32(hash, 4), BitConverter.ToUInt32(hash, 8) };
        }

        private static bool TryFindUser(string accountName, out int uid)
        {
            uid = -1;
            if (string.IsNullOrEmpty(accountName))
            {
                return false;
            }
            string name = accountName.Trim();
            int slash = name.IndexOf('\\');
            if (slash >= 0)
            {
                string domain = name.Substring(0, slash);
                name = name.Substring(slash + 1);
                if (!IsThisMachine(domain)) return false;
            }
            int at = name.IndexOf('@');
            if (at >= 0)
            {
                string domain = name.Substring(at + 1);
                name = name.Substring(0, at);
                if (!IsThisMachine(domain)) return false;
            }
            if (name.Length == 0 || !File.Exists("/etc/passwd"))
            {
                return false;
            }
            foreach (string line in File.ReadAllLines("/etc/passwd"))
            {
                // name:password:uid:gid:gecos:home:shell
                string[] parts = line.Split(':');
                if (parts.Length >= 3 && string.Equals(parts[0], name, StringComparison.OrdinalIgnoreCase) &&
                    int.TryParse(parts[2], out uid))
                {
                    return true;
                }
            }
            uid = -1;
            return false;
        }

        private static bool IsThisMachine(string domain)
        {
            return domain.Length == 0 || domain == "." ||
                   string.Equals(domain, Environment.MachineName, StringComparison.OrdinalIgnoreCase) ||
                   string.Equals(domain, Environment.UserDomainName, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Leaves the code that Marshal.GetLastWin32Error then returns, as the Win32 call would.
        /// Mono keeps that value through an internal setter of Marshal.
        /// </summary>
        private static void SetLastError(int error)
        {
            MethodInfo setter = typeof(Marshal).GetMethod("SetLastWin32Error", BindingFlags.NonPublic | BindingFlags.Static)
                                ?? typeof(Marshal).GetMethod("SetLastPInvokeError", BindingFlags.Public | BindingFlags.Static);
            if (setter != null)
            {
                setter.Invoke(null, new object[] { error });
            }
        }
    }
}
