/*
 * Extension methods that create a DispatcherTimer, run an action on each tick, start it and return
 * it. The int form converts seconds to a TimeSpan and delegates to the TimeSpan form.
 */
using System;
using System.Windows.Threading;

namespace JustTweets.Domain
{
    public static class TimerHelper
    {
        public static DispatcherTimer SecondsInterval(this int seconds, Action todo)
        {
            return EveryDo(TimeSpan.FromSeconds(seconds), todo);
        }
        public static DispatcherTimer EveryDo(this TimeSpan interval, Action todo)
        {
            var dt = new DispatcherTimer();
            dt.Interval = interval;
            dt.Tick += (s, e) => todo();
            dt.Start();
            return dt;
        }
    }
}
