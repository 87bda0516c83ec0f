/*
 * Moves an app's output file into that app's own uploads subfolder under a unique name. Then, when
 * online, it uploads everything waiting in that subfolder.
 */
namespace KindleDesktopService
{
    using KindleDesktopService.Models;
    using KindleDesktopService.ServiceCore;
    using System;
    using System.IO;

    internal class BackgroundWorker
    {
        private static AppData appData = AppContext.getAppData();

        private static ServiceLogger LOG = LoggerInstance.getLogger();

        private AppModel m_appModel;

        public BackgroundWorker(AppModel appModel)
        {
            m_appModel = appModel;
        }

        internal void uploadFile(string filePath)
        {
            string appName = "";
            // With no app model the name stays empty, and Path.Combine leaves the uploads folder
            // itself as the target.
            if (m_appModel != null)
            {
                appName = m_appModel.AppName;
            }
            DirectoryInfo di = Directory.CreateDirectory(Path.Combine(Constants.SERVICE_UPLOADS_FOLDER, appName));
            // A missing source file is not an error: whatever is already queued in the folder is
            // still sent.
            if (File.Exists(filePath))
            {
                try
                {
                    string uploadFileName = getUploadFilePrefix();
                    // A random file name makes each moved name unique, e.g. "App_id_1.0_k3f2x0qa.log",
                    // so repeated moves do not clash. Unlike a temp file name, it leaves no file behind.
                    uploadFileName += Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) + Path.GetExtension(filePath);
                    File.Move(filePath, Path.Combine(di.FullName, uploadFileName));
                }
                catch (Exception e)
                {
                    LOG.logError(e.Message, e.ToString());
                }
            }
            if (KindleServiceUtility.isOnline())
            {
                // Sends every file in the folder, so files left behind by earlier failed uploads
                // are retried here.
                FileUploader.uploadFilesInDirectory(di.FullName);
            }
        }

        private string getUploadFilePrefix()
        {
            if (m_appModel == null)
            {
                return String.Empty;
            }
            // The empty last element adds a closing underscore before the random part, and a
            // missing id or version leaves an empty part, e.g. "KDS_id__".
            string[] arr = new string[] { m_appModel.AppName, m_appModel.getAppId(), m_appModel.getAppVersion(), "" };
            return String.Join("_", arr);
        }
    }
}
