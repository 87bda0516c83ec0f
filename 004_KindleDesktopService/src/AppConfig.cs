namespace KindleDesktopService
{
    using System;
    using System.IO;

    /// <summary>
    /// The service's name and folders; ConfigGenerator writes one config file an app into
    /// SERVICE_CONFIG_FOLDER.
    /// </summary>
    public static class AppConfig
    {
        public static readonly string SERVICE_NAME = "KindleDesktopService";
        public static readonly string SERVICE_ROOT_FOLDER = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Amazon", SERVICE_NAME);
        public static readonly string SERVICE_CONFIG_FOLDER = Path.Combine(SERVICE_ROOT_FOLDER, "config");
    }
}
