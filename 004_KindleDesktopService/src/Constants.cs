namespace KindleDesktopService
{
    using System.IO;

    /// <summary>
    /// Files and folders of the service inside its root folder.
    /// </summary>
    static class Constants
    {
        // Written by NLog (KindleDesktopService.exe.nlog names the same path).
        public static readonly string SERVICE_LOGS_FILE = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "logs", "KindleDesktopService.log");
        public static readonly string SERVICE_UPLOADS_FOLDER = Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "uploads");
    }
}
