namespace KindleDesktopService.Models
{
    using System.Runtime.Serialization;

    /// <summary>
    /// Names one registry value: hive, key path and value name.
    /// </summary>
    [DataContract()]
    public class Registry
    {
        [DataMember()]
        public string RegHive { get; set; }

        [DataMember()]
        public string RegKey { get; set; }

        [DataMember()]
        public string RegValue { get; set; }
    }
}
