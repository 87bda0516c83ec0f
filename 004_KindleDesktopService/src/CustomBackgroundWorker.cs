/*
 * Loads a method from an assembly named in an app's config and calls it on a timer. When the entry
 * asks for it, the returned value is recorded as a metric.
 */
namespace KindleDesktopService
{
    using KindleDesktopService.Models;
    using KindleDesktopService.ServiceCore;
    using System;
    using System.Reflection;
    using System.Timers;

    public class CustomBackgroundWorker
    {
        private AppModel m_appModel;

        private CustomAssemblyModel m_customAssemblyModel;    

        public CustomBackgroundWorker(CustomAssemblyModel customAssemblyModel, AppModel appModel)
        {
            m_appModel = appModel;
            m_customAssemblyModel = customAssemblyModel;
        }

        public void configureBackgroundWorker()
        {
            // The expanded path is written back into the model, so after this call the config
            // object holds the expanded path.
            m_customAssemblyModel.AssemblyPath = Environment.ExpandEnvironmentVariables(m_customAssemblyModel.AssemblyPath);
            Assembly assembly = Assembly.LoadFile(m_customAssemblyModel.AssemblyPath);
            Type type = assembly.GetType(m_customAssemblyModel.ClassType);
            // GetMethod by name alone finds only a public method and throws if the name is
            // overloaded. Invoke passes a null target, so the method must be static and take one
            // string.
            MethodInfo method = type.GetMethod(m_customAssemblyModel.MethodName);
            System.Timers.Timer timer = TimerThreadPool.getTimerThread(m_customAssemblyModel.ActionInterval);
            timer.Elapsed += delegate (object sender, ElapsedEventArgs e) { timer_Elapsed(sender, e, method); };
        }

        private void timer_Elapsed(object sender, ElapsedEventArgs e, MethodInfo method)
        {
            // Passes the registry CU_SID as the only argument, or null for an app without a registry section.
            object functionCallResult = method.Invoke(null, new string[] { m_appModel.RegistryConfig?.CU_SID });
            string assemblyDetails=string.Empty;
            if (m_appModel != null)
            {
                assemblyDetails += m_appModel.getAppId() + "-" + m_appModel.getAppVersion() + "-";
            }
            // Gives a metric name such as "id-1.0-Ns.Type-Method"; a null result becomes an empty
            // value through Convert.ToString.
            assemblyDetails += m_customAssemblyModel.ClassType + "-" + m_customAssemblyModel.MethodName;
            if (m_customAssemblyModel.ServiceAction.Equals(CustomAssemblyModel.SERVICE_ACTION.METRIC))
            {
                MetricsProcessor.logMetric(new Metric(assemblyDetails, Convert.ToString(functionCallResult), ""));
            }
        }
    }
}
