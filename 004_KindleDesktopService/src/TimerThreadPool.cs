/*
 * Creates repeating System.Timers.Timer instances and records each in one shared list under a
 * lock. A single call stops and disposes all of them and empties the list, so timers made later
 * form a fresh set.
 */
namespace KindleDesktopService
{
    using System.Collections.Generic;
    using System.Timers;

    /// <summary>
    /// Hands out running timers and keeps them, so that OnStop can stop them all.
    /// </summary>
    public static class TimerThreadPool
    {
        private static readonly List<Timer> m_timers = new List<Timer>();

        public static Timer getTimerThread(long interval)
        {
            Timer timer = new Timer(interval);
            // With AutoReset, Elapsed fires every interval until the timer is stopped; callers
            // attach their handlers to the timer they get back.
            timer.AutoReset = true;
            lock (m_timers)
            {
                m_timers.Add(timer);
            }
            timer.Start();
            return timer;
        }

        public static void stopAllTimerThreads()
        {
            lock (m_timers)
            {
                foreach (Timer timer in m_timers)
                {
                    timer.Stop();
                    timer.Dispose();
                }
                m_timers.Clear();
            }
        }
    }
}
