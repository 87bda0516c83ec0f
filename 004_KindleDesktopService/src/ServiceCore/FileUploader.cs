/*
 * Posts files to the upload host one at a time and deletes each file once the host answers 200.
 * The request body is written synchronously, and the response is awaited through BeginGetResponse.
 * ResponseCallBack stores the response in a RequestState, TimeoutCallback aborts the request after
 * the timeout, and uploadFile spins until the response appears. A file that fails for any reason
 * stays on disk for the next call. The header and query values are fixed when the type loads.
 */
namespace KindleDesktopService.ServiceCore
{
    using KindleDesktopService;
    using System;
    using System.IO;
    using System.Net;
    using System.Text;
    using System.Threading;

    public class FileUploader
    {
        private static readonly string m_contentTypeHeaderName;
        private static readonly string m_deviceTypeHeaderName;
        private static readonly string m_DSNHeaderName;
        private static readonly string m_DETformatValue;
        private static readonly string m_contentTypeHeaderValue;
        private static readonly string m_contentType;
        private static readonly string m_requestMethod;
        private static readonly string DET_HOST;
        private static readonly string DET_DSN_NAME;
        private static readonly string DET_DEVICE_TYPE;
        private static readonly int m_requestTimeOut;
        private static ServiceLogger LOG;

        /// <summary>
        /// Runs once before first use. It makes sure the uploads folder exists and reads the host
        /// from the UploadsHost app setting, falling back to a built-in default.
        /// </summary>
        static FileUploader()
        {
            m_contentTypeHeaderName = "X-Content-Type";
            m_deviceTypeHeaderName = "X-DeviceType";
            m_DSNHeaderName = "X-DSN";
            m_DETformatValue = "CrashReport";
            m_contentTypeHeaderValue = "application/octet-stream";
            m_contentType = "Text/Plain";
            m_requestMethod = WebRequestMethods.Http.Post;
            DET_HOST = System.Configuration.ConfigurationManager.AppSettings["UploadsHost"] ?? "https://uploads.example";
            DET_DSN_NAME = "kca";
            DET_DEVICE_TYPE = "DEVICE_TYPE_ID";
            m_requestTimeOut = 120000; // Currently set to 2mins
            LOG = LoggerInstance.getLogger();
            Directory.CreateDirectory(Constants.SERVICE_UPLOADS_FOLDER);
        }

        /// <summary>
        /// Builds DET_HOST + "/logs?key=" + file name +
        /// "&amp;dsn=kca&amp;device-type=DEVICE_TYPE_ID&amp;format=CrashReport", e.g.
        /// key=KDS_id__k3f2x0qa.log.
        /// </summary>
        private static string generateUrl(string fileName)
        {
            string reqUrl = DET_HOST + "/logs?key=" + fileName;
            reqUrl += "&dsn=" + DET_DSN_NAME;
            reqUrl += "&device-type=" + DET_DEVICE_TYPE;
            reqUrl += "&format=" + m_DETformatValue;
            return reqUrl;
        }

        public static void uploadFile(string file)
        {
            FileStream fs = null;
            try
            {
                // Only the file name, not its folder, becomes the key in the URL.
                Uri targetUri = new Uri(generateUrl(Path.GetFileName(file)));

                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(targetUri);
                fs = new FileStream(file, FileMode.Open);
                request.Headers.Set(m_contentTypeHeaderName, m_contentTypeHeaderValue);
                request.Headers.Set(m_deviceTypeHeaderName, DET_DEVICE_TYPE);
                request.Headers.Set(m_DSNHeaderName, DET_DSN_NAME);
                request.ContentType = m_contentType;
                request.Method = m_requestMethod;
                // The whole file is read into one buffer of its length and written to the request
                // stream in one go, so ContentLength has to equal that byte count.
                request.ContentLength = fs.Length;
                //Write the data to the stream by reading the file stream
                Stream s = request.GetRequestStream();
                Byte[] buffer = new Byte[fs.Length]; //Getting the length of the file
                fs.Read(buffer, 0, (int)fs.Length);
                s.Write(buffer, 0, (int)fs.Length);
                s.Close();
                fs.Close();

                RequestState reqState = new RequestState();
                reqState.request = request;

                IAsyncResult asyncResult = request.BeginGetResponse(
                                        new AsyncCallback(ResponseCallBack), reqState);
                // executeOnlyOnce is true, so TimeoutCallback runs a single time. That is either
                // when the response completes, with timedOut false, or after m_requestTimeOut,
                // with timedOut true.
                ThreadPool.RegisterWaitForSingleObject(asyncResult.AsyncWaitHandle,
                                        new WaitOrTimerCallback(TimeoutCallback), request, m_requestTimeOut, true);

                // The callback stores the response; wait for it (or the timeout) before reading it.
                SpinWait.SpinUntil(() => reqState.response != null, m_requestTimeOut);
                HttpWebResponse httpWebResponse = (HttpWebResponse)reqState.response;
                // Only 200 counts as success. Any other status, including other 2xx codes, is
                // logged and counted, and the file is kept for a later retry.
                if (httpWebResponse.StatusCode != HttpStatusCode.OK)
                {
                    // Log Error
                    MetricsProcessor.logMetric(new Metric("File-upload-failed", "", ""));
                    LOG.logInfo("Sending upload request failed: " + httpWebResponse.StatusCode);
                }
                else
                {
                    File.Delete(file);
                    // Success
                }
                // Closing frees the connection for the next upload.
                httpWebResponse.Close();
            }
            catch (Exception e)
            {
                // Any failure is logged and counted as a metric; the file stays in the folder,
                // closed so that a later run can open it again.
                if (fs != null) fs.Close();
                MetricsProcessor.logMetric(new Metric("File-upload-failed", "", ""));

                LOG.logInfo("Upload file failed: " + e.Message, e.ToString());
            }
        }

        /// <summary>
        /// Sends the files one after another in the order Directory.GetFiles returns, each waiting
        /// up to m_requestTimeOut for its answer.
        /// </summary>
        public static void uploadFilesInDirectory(string uploadDirectory)
        {
            string[] files = Directory.GetFiles(uploadDirectory);
            foreach (string file in files)
            {
                uploadFile(file);
            }
        }

        /// <summary>
        /// Runs asynchronously once the request completes, fails or is aborted. It only hands the
        /// response over, and uploadFile reads it.
        /// </summary>
        private static void ResponseCallBack(IAsyncResult result)
        {
            RequestState reqState = (RequestState)result.AsyncState;
            WebRequest webRequest = reqState.request;

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)webRequest.EndGetResponse(result);
            }
            catch (WebException e)
            {
                // An answer other than 2xx comes as a WebException that carries the response, so
                // uploadFile checks its status. Without a response, the wait runs out and its catch logs it.
                response = (HttpWebResponse)e.Response;
            }
            reqState.response = response;
        }

        /// <summary>
        /// When the request finishes in time, timedOut is false and there is nothing to cancel.
        /// Abort makes EndGetResponse fail inside ResponseCallBack.
        /// </summary>
        private static void TimeoutCallback(object state, bool timedOut)
        {
            if (timedOut)
            {
                HttpWebRequest httpWebRequest = state as HttpWebRequest;
                if (httpWebRequest != null)
                {
                    httpWebRequest.Abort();
                }
            }
        }
    }

    /// <summary>
    /// Carries the request into ResponseCallBack and the response back to uploadFile; uploadFile
    /// makes one instance per upload.
    /// </summary>
    public class RequestState
    {
        private static int BUFFER_SIZE = 1024;
        public StringBuilder requestData;
        public byte[] bufferRead;
        public WebRequest request;
        // Written by the response callback's thread and read by uploadFile's.
        public volatile WebResponse response;
        public Stream responseStream;

        public RequestState()
        {
            bufferRead = new byte[BUFFER_SIZE + 1];
            requestData = new StringBuilder("");
            request = null;
            responseStream = null;
        }
    }
}
