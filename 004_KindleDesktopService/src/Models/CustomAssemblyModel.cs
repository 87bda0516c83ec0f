/*
 * Config entry for one custom assembly: where to load it from, which type and method to call, how
 * often to call it, and what to do with the result.
 */
namespace KindleDesktopService.Models
{
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Json;

    #region CustomAssemblyModel
    [DataContract()]
    public class CustomAssemblyModel
    {
        private string m_assemblyPath;
        private string m_classType;
        private string m_methodName;
        private SERVICE_ACTION m_serviceAction;
        private int m_actionInterval;

        /// <summary>
        /// Passed straight to TimerThreadPool.getTimerThread as the interval between calls.
        /// </summary>
        [DataMember()]
        public int ActionInterval
        {
            get { return this.m_actionInterval; }
            set { this.m_actionInterval = value; }
        }

        [DataMember()]
        public SERVICE_ACTION ServiceAction
        {
            get { return this.m_serviceAction; }
            set { this.m_serviceAction = value; }
        }


        [DataMember()]
        public string MethodName
        {
            get { return this.m_methodName; }
            set { this.m_methodName = value; }
        }

        [DataMember()]
        public string ClassType
        {
            get { return this.m_classType; }
            set { this.m_classType = value; }
        }

        /// <summary>
        /// May contain environment variables; configureBackgroundWorker expands them before loading
        /// the assembly.
        /// </summary>
        [DataMember()]
        public string AssemblyPath
        {
            get { return this.m_assemblyPath; }
            set { this.m_assemblyPath = value; }
        }

        /// <summary>
        /// Only METRIC leads to anything in CustomBackgroundWorker, which then records the call's
        /// result as a metric; with LOG the result is not used.
        /// </summary>
        [DataContract()]
        public enum SERVICE_ACTION
        {
            LOG, METRIC
        }
    }
    #endregion CustomAssemblyModel
}
