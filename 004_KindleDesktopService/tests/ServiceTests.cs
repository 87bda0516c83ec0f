/*
 * Integration tests for the service. A shared fixture starts StandInServer under mono for metrics
 * and the online check, plus an in-process HttpListener for uploads, both on loopback ports. Each
 * test first clears the config folder and the SQLite metrics table. It then writes a KCA.config
 * JSON and runs either AppConfigurator.Initialize or the service's start and stop. Finally it
 * polls with SpinWait until files appear in the store folder or rows in M_T. Tests share folders,
 * the metrics database and keys under HKEY_USERS, so they depend on xUnit running one class's
 * tests one at a time.
 */
namespace KindleDesktopService.Tests
{
    using KindleDesktopService.Models;
    using KindleDesktopService.ServiceCore;
    using Microsoft.Win32;
    using System;
    using System.Collections.Generic;
    using System.Data.SQLite;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Text;
    using System.Threading;
    using Xunit;

    /// <summary>
    /// The uploads host that App.config names, on 127.0.0.1:18767: answers each POST with Status and,
    /// on 200, stores the body under its key, as the stand-in server does.
    /// </summary>
    public class UploadsHost
    {
        /// <summary>
        /// Volatile because a test sets it on its own thread while the listener task reads it once
        /// per request. 200 stores the body; any other code is only sent back, so nothing is
        /// stored.
        /// </summary>
        public volatile int Status = 200;
        private readonly HttpListener listener = new HttpListener();

        public UploadsHost(string store)
        {
            listener.Prefixes.Add("http://127.0.0.1:18767/");
            listener.Start();
            System.Threading.Tasks.Task.Run(() =>
            {
                while (true)
                {
                    HttpListenerContext context = listener.GetContext();
                    MemoryStream body = new MemoryStream();
                    context.Request.InputStream.CopyTo(body);
                    // A remote host answers after BeginGetResponse returns, so the response callback
                    // runs on a pool thread, as it does for the service.
                    Thread.Sleep(100);
                    int status = Status;
                    // The query's key becomes the file name in the store folder, which is where
                    // waitForUpload looks for AppName_AppId_AppVersion_ names.
                    if (status == 200) File.WriteAllBytes(Path.Combine(store, context.Request.QueryString["key"]), body.ToArray());
                    context.Response.StatusCode = status;
                    context.Response.Close();
                }
            });
        }
    }

    /// <summary>
    /// Starts the stand-in server on 127.0.0.1:18765 (metrics and the online check) and the uploads
    /// host once for all tests.
    /// </summary>
    public class ServerFixture : IDisposable
    {
        /// <summary>
        /// Shared as StandInServer's store folder and as the upload host's folder, so metrics.log
        /// and uploaded files both land here. The server's updates folder is this path plus
        /// "-updates".
        /// </summary>
        public readonly string Store = Path.Combine(Path.GetTempPath(), "kds-tests-store");
        public readonly UploadsHost Uploads;
        private readonly Process server;

        public ServerFixture()
        {
            // Removed first so that files from an earlier run can't satisfy a test's waits.
            if (Directory.Exists(Store)) Directory.Delete(Store, true);
            // The service root under CommonApplicationData is created up front; configs, uploads
            // and appdata.dat are written beneath it.
            Directory.CreateDirectory(AppConfig.SERVICE_ROOT_FOLDER);
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandInServer.exe");
            server = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" 18765 \"" + Store + "\" \"" + Store + "-updates\"") { UseShellExecute = false, RedirectStandardOutput = true });
            // Blocks until the server prints its listening line, so no test sends a request before
            // the listener has started.
            server.StandardOutput.ReadLine();
            // Drains the rest of standard output in the background. The server prints a line for
            // each request and would otherwise block once the pipe buffer filled.
            System.Threading.Tasks.Task.Run(() => server.StandardOutput.ReadToEnd());
            Uploads = new UploadsHost(Store);
        }

        public void Dispose()
        {
            // Only the server process is ended; the upload listener runs until the test process
            // exits.
            server.Kill();
        }
    }

    public class ServiceTests : IClassFixture<ServerFixture>, IDisposable
    {
        private const string SID = "S-1-5-21-4242";
        private readonly ServerFixture fixture;

        /// <summary>
        /// Exposes the protected OnStart and OnStop, which the service control manager would
        /// otherwise call.
        /// </summary>
        private class TestableService : KindleDesktopServiceBase
        {
            public void Start() { OnStart(new string[0]); }
            /// <summary>
            /// `new` hides the inherited Stop; this one runs OnStop alone.
            /// </summary>
            public new void Stop() { OnStop(); }
        }

        public ServiceTests(ServerFixture fixture)
        {
            this.fixture = fixture;
            // Deleted so each test sees only the config it writes.
            // MissingConfigFolderRecordsFailure depends on the folder being absent.
            if (Directory.Exists(AppConfig.SERVICE_CONFIG_FOLDER)) Directory.Delete(AppConfig.SERVICE_CONFIG_FOLDER, true);
            using (SQLiteConnection connection = new SQLiteConnection(MetricsConstants.DB_CREATE_STRING))
            {
                connection.Open();
                // The create query runs ahead of the DELETE in the same command, so the delete has
                // a table to act on even when the database is new.
                new SQLiteCommand(MetricsConstants.CREATE_TABLE_QUERY + "DELETE FROM M_T", connection).ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            TimerThreadPool.stopAllTimerThreads();
        }

        private static List<string> storedMetrics()
        {
            List<string> metrics = new List<string>();
            using (SQLiteConnection connection = new SQLiteConnection(MetricsConstants.DB_CREATE_STRING))
            {
                connection.Open();
                SQLiteCommand command = new SQLiteCommand("SELECT Na, Va FROM M_T", connection);
                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Names and values are stored scrambled, so both columns go through
                        // restoreString before being joined. A metric with an empty value reads,
                        // for example, as "Service-started=".
                        metrics.Add(MetricsProcessor.restoreString((string)reader[0]) + "=" + MetricsProcessor.restoreString((string)reader[1]));
                    }
                }
            }
            return metrics;
        }

        private static void writeConfig(string json)
        {
            Directory.CreateDirectory(AppConfig.SERVICE_CONFIG_FOLDER);
            // The app's single config, which the service reads from the config folder when it
            // initializes.
            File.WriteAllText(Path.Combine(AppConfig.SERVICE_CONFIG_FOLDER, "KCA.config"), json);
        }

        private static void waitFor(Func<bool> condition)
        {
            // Fails the test unless the condition turns true within 15 seconds. The test timers
            // tick every 0.1 to 1 second, so the limit leaves room for many ticks.
            Assert.True(SpinWait.SpinUntil(condition, 15000));
        }

        /// <summary>Waits until the server holds the text under a name of that pattern and KCA's upload folder is empty.</summary>
        private void waitForUpload(string pattern, string text)
        {
            waitFor(() => Directory.GetFiles(fixture.Store, pattern).Any(f => File.ReadAllText(f) == text));
            // An empty folder shows the queued copy was deleted after a 200 answer. The folder
            // must exist by then, because GetFiles throws on a missing folder.
            waitFor(() => Directory.GetFiles(Path.Combine(Constants.SERVICE_UPLOADS_FOLDER, "KCA")).Length == 0);
        }

        [Fact]
        public void ServiceStartReadsConfigsAndStopRecordsAndStopsTimers()
        {
            writeConfig("{\"AppName\":\"KCA\"}");
            TestableService service = new TestableService();
            service.Start();
            // A timer the service did not create. Once Stop has run it must be disabled too, which
            // shows OnStop stops every pooled timer.
            System.Timers.Timer timer = TimerThreadPool.getTimerThread(60000);
            service.Stop();

            Assert.False(timer.Enabled);
            List<string> metrics = storedMetrics();
            // Start-time metrics carry a changing value and are left out. The others must appear
            // in this order with empty values.
            Assert.Equal(new[] { "Service-on-start=", "Service-started=", "Service-stopped=" }, metrics.Where(m => !m.StartsWith("Service-start-time")));
            Assert.True(File.Exists(Path.Combine(AppConfig.SERVICE_ROOT_FOLDER, "appdata.dat")));
        }

        [Fact]
        public void MissingConfigFolderRecordsFailure()
        {
            // The constructor deleted the config folder, so Initialize must record the failure as
            // a metric rather than throw.
            AppConfigurator.Initialize();
            Assert.Contains("Service-init-failed=no-config", storedMetrics());
        }

        [Fact]
        public void UploadTimerMovesExpandedFileWithPrefixAndPostsIt()
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "kds-app")).FullName;
            Environment.SetEnvironmentVariable("KDS_TEST_APP", folder);
            File.WriteAllText(Path.Combine(folder, "app.log"), "log text");
            // FilePath uses %KDS_TEST_APP%, so the upload proves environment variables are
            // expanded. The expected name is KCA_id7_1.0_ plus a unique part, keeping the .log
            // extension.
            writeConfig("{\"AppName\":\"KCA\",\"AppId\":\"id7\",\"AppVersion\":\"1.0\",\"UploadFilesData\":[{\"FilePath\":\"%KDS_TEST_APP%/app.log\",\"Interval\":1000}]}");

            AppConfigurator.Initialize();

            waitForUpload("KCA_id7_1.0_*.log", "log text");
            // The source file is moved into the upload queue, not copied.
            Assert.False(File.Exists(Path.Combine(folder, "app.log")));
            // The unique part of the name leaves no temp file behind.
            string unique = Path.GetFileNameWithoutExtension(Directory.GetFiles(fixture.Store, "KCA_id7_1.0_*.log").Single()).Substring("KCA_id7_1.0_".Length);
            Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), unique + ".tmp")));
        }

        [Fact]
        public void UploadAnsweredWithErrorStaysQueuedAndIsSentOnALaterTick()
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "kds-app")).FullName;
            File.WriteAllText(Path.Combine(folder, "crash.log"), "crash text");
            // Here the path is written literally, with no variable; the 500 ms interval keeps
            // retries frequent.
            writeConfig("{\"AppName\":\"KCA\",\"AppId\":\"id8\",\"AppVersion\":\"1.0\",\"UploadFilesData\":[{\"FilePath\":\"" + folder + "/crash.log\",\"Interval\":500}]}");
            // Set before Initialize so that the very first attempt is refused.
            fixture.Uploads.Status = 500;
            try
            {
                AppConfigurator.Initialize();
                // Two failure metrics mean at least two ticks have tried the queued file.
                waitFor(() => storedMetrics().Count(m => m == "File-upload-failed=") >= 2);
                // Only one queued copy exists, because the source was moved out on the first tick
                // and can't be queued again.
                Assert.Single(Directory.GetFiles(Path.Combine(Constants.SERVICE_UPLOADS_FOLDER, "KCA"), "KCA_id8_1.0_*.log"));
            }
            finally
            {
                // Restored in finally so a failed assertion can't leave later tests' uploads
                // refused.
                fixture.Uploads.Status = 200;
            }
            // With 200 restored, a later tick sends the same queued file and the folder empties.
            waitForUpload("KCA_id8_1.0_*.log", "crash text");
        }

        [Fact]
        public void PluginCheckRecordsCrashMonitorResult()
        {
            // Created under HKEY_USERS, beneath the SID that the config's CU_SID names. The binary
            // value holds the add-in path as UTF-16 bytes, as Encoding.Unicode writes them.
            using (RegistryKey key = Microsoft.Win32.Registry.Users.CreateSubKey(SID + "\\Software\\Microsoft\\Office\\16.0\\Word\\Resiliency\\DisabledItems"))
            {
                key.SetValue("1A2B", Encoding.Unicode.GetBytes("C:\\addins\\KindleCreateAddIn.vsto"), RegistryValueKind.Binary);
            }
            string dll = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CrashMonitor.dll");
            writeConfig("{\"AppName\":\"KCA\",\"AppId\":\"id7\",\"AppVersion\":\"1.0\",\"RegistryConfig\":{\"CU_SID\":\"" + SID + "\"},"
                + "\"CustomAssemblies\":[{\"ActionInterval\":100,\"ServiceAction\":1,\"MethodName\":\"isAppDisabled\",\"ClassType\":\"KindleCreateAddIn.CrashMonitor\",\"AssemblyPath\":\"" + dll + "\"}]}");
            try
            {
                AppConfigurator.Initialize();
                waitFor(() => storedMetrics().Contains("id7-1.0-KindleCreateAddIn.CrashMonitor-isAppDisabled=True"));
            }
            finally
            {
                // Removes the whole Microsoft subtree under the test SID, even when the wait
                // fails.
                Microsoft.Win32.Registry.Users.DeleteSubKeyTree(SID + "\\Software\\Microsoft");
            }
        }

        [Fact]
        public void MetricsAreScrambledThenFlushedInBatchesAndPurged()
        {
            // Twelve metrics, two more than the ten that one flush sends.
            for (int i = 0; i < 12; i++)
            {
                MetricsProcessor.logMetric(new Metric("Book-" + i, "v" + i, "ms"));
            }
            using (SQLiteConnection connection = new SQLiteConnection(MetricsConstants.DB_CREATE_STRING))
            {
                connection.Open();
                string stored = (string)new SQLiteCommand("SELECT Na FROM M_T LIMIT 1", connection).ExecuteScalar();
                // The stored name differs from the plain text, yet restoreString gives it back.
                Assert.NotEqual("Book-0", stored);
                Assert.Equal("Book-0", MetricsProcessor.restoreString(stored));
            }

            // Sends one batch to the server as a GET under /metrics/ and purges the rows it sent.
            MetricsProcessor.flushMetrics();

            // The server appends each request's path and query as one line, so the last line is
            // this flush.
            string line = File.ReadAllLines(Path.Combine(fixture.Store, "metrics.log")).Last();
            // Each metric is encoded as /metric-:NAME@v=VALUE@u=UNIT, in insertion order.
            Assert.StartsWith("/metrics/1/action/metric-:Book-0@v=v0@u=ms/metric-:Book-1", line);
            Assert.EndsWith("session=kindleservice_" + KindleDesktopService.AppContext.getAppData().ServiceId, line);
            // Splitting gives one more part than there are separators, so subtracting one counts
            // the metrics: 10.
            Assert.Equal(10, line.Split(new[] { "/metric-:" }, StringSplitOptions.None).Length - 1);
            // Only the two metrics beyond the batch stay in the table.
            Assert.Equal(new[] { "Book-10=v10", "Book-11=v11" }, storedMetrics());
        }

        [Fact]
        public void AppModelTakesConfiguredValuesThenRegistryThenEmpty()
        {
            // The same key path that the RegistryConfig below names, reached through HKEY_USERS
            // and the SID.
            using (RegistryKey key = Microsoft.Win32.Registry.Users.CreateSubKey(SID + "\\Software\\Amazon\\KindleWordAddIn"))
            {
                key.SetValue("appId", "reg-id");
                key.SetValue("Version", "2.0");
            }
            RegistryConfig registry = new RegistryConfig
            {
                CU_SID = SID,
                AppId = new Models.Registry { RegHive = "HKEY_CURRENT_USER", RegKey = "Software\\Amazon\\KindleWordAddIn", RegValue = "appId" },
                AppVersion = new Models.Registry { RegHive = "HKEY_CURRENT_USER", RegKey = "Software\\Amazon\\KindleWordAddIn", RegValue = "Version" }
            };
            AppModel fromRegistry = new AppModel { AppName = "KCA", RegistryConfig = registry };
            AppModel configured = new AppModel { AppName = "KCA", AppId = "own", AppVersion = "1.0", RegistryConfig = registry };
            AppModel bare = new AppModel { AppName = "KCA" };

            // With no AppId or AppVersion set, both values come from the registry.
            Assert.Equal("reg-id|2.0", fromRegistry.getAppId() + "|" + fromRegistry.getAppVersion());
            // Values set in the config take precedence over the registry.
            Assert.Equal("own|1.0", configured.getAppId() + "|" + configured.getAppVersion());
            // With no values and no registry config, both are empty, leaving only the separator.
            Assert.Equal("|", bare.getAppId() + "|" + bare.getAppVersion());
        }

        [Fact]
        public void InstallutilRunsTheInstallerForTheServiceItStarts()
        {
            // Runs installutil under mono from the output folder; its output must show that the
            // installer's commit step ran.
            ProcessStartInfo info = new ProcessStartInfo("mono", "/usr/lib/mono/4.5/installutil.exe KindleDesktopService.exe")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            };
            using (Process installutil = Process.Start(info))
            {
                // The whole output is read before WaitForExit, so a full pipe can't block the
                // child process.
                Assert.Contains("OnCommitted", installutil.StandardOutput.ReadToEnd());
                installutil.WaitForExit();
                Assert.Equal(0, installutil.ExitCode);
            }
            // The installer's ServiceInstaller must register the same name the service runs under.
            System.ServiceProcess.ServiceInstaller service = new KindleServiceInstaller().Installers.OfType<System.ServiceProcess.ServiceInstaller>().Single();
            Assert.Equal(new TestableService().ServiceName, service.ServiceName);
        }
    }
}
