namespace KindleDesktopService.Models
{
    using Microsoft.Win32;
    using System.Runtime.Serialization;

    /// <summary>
    /// Where the app's id and version lie in the registry of the user CU_SID. The service runs as
    /// LocalSystem, so that user's HKEY_CURRENT_USER is read as HKEY_USERS\sid.
    /// </summary>
    [DataContract()]
    public class RegistryConfig
    {
        [DataMember()]
        public string CU_SID { get; set; }

        [DataMember()]
        public Registry AppId { get; set; }

        [DataMember()]
        public Registry AppVersion { get; set; }

        public string getAppId(string sid)
        {
            return readValue(AppId, sid);
        }

        public string getAppVersion(string sid)
        {
            return readValue(AppVersion, sid);
        }

        private static string readValue(Registry entry, string sid)
        {
            if (entry == null)
            {
                return string.Empty;
            }
            using (RegistryKey key = Microsoft.Win32.Registry.Users.OpenSubKey(sid + "\\" + entry.RegKey))
            {
                object value = key == null ? null : key.GetValue(entry.RegValue);
                return value == null ? string.Empty : value.ToString();
            }
        }
    }
}
