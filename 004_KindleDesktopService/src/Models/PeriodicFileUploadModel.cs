namespace KindleDesktopService.Models
{
    using System.Runtime.Serialization;

    /// <summary>
    /// One file to upload, and how often (milliseconds).
    /// </summary>
    [DataContract()]
    public class PeriodicFileUploadModel
    {
        [DataMember()]
        public string FilePath { get; set; }

        [DataMember()]
        public long Interval { get; set; }
    }
}
