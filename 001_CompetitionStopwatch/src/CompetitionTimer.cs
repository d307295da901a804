/*
 * Measures elapsed competition time with a DispatcherTimer that fires every 50 ms on the
 * dispatcher thread. Start records the wall-clock start, captures a tick-count baseline and starts
 * the timer. Each tick recomputes the time since that baseline, stores it in CurrentTimespan and
 * raises Tick with it. Stop halts the timer and records the wall-clock stop time.
 */
using System;
using System.Windows.Threading;
using PGK.Extensions;

namespace CompetitionStopwatch
{
    class CompetitionTimer
    {
        public delegate void TimerTicksEventHandler(Object sender, TimerEventArgs e);
        public event TimerTicksEventHandler Tick;

        private TimeSpan currentTimespan;
        /// <summary>
        /// Holds the value from the latest tick, so it can lag real time by up to one interval and
        /// keeps its last value after Stop.
        /// </summary>
        public TimeSpan CurrentTimespan
        {
            get { return currentTimespan; }
        }


        private DateTime startDateTime;
        public DateTime StartDatetime
        {
            get { return startDateTime; }
        }

        private DateTime stopDateTime;
        public DateTime StopDatetime
        {
            get { return stopDateTime; }
        }

        private bool isRunning;

        public bool IsRunning
        {
            get { return isRunning; }
        }

        public void Start()
        {
            startDateTime = DateTime.Now;
            _timer = new DispatcherTimer();
            // The interval only sets how often Tick reports, not the measurement precision,
            // because each tick reads the tick count afresh.
            _timer.Interval = TimeSpan.FromMilliseconds(50);
            // Captured once per Start, so each tick reports total time since Start instead of
            // summing intervals; a tick 1230 ms later gives 1.23 s.
            var beginTime = Environment.TickCount;
            _timer.Tick += (s, a) =>
            { // Aktuell vergangene Zeit immer neu ausrechnen
                currentTimespan = TimeSpan.FromMilliseconds(Environment.TickCount - beginTime);
                if (Tick.IsNotNull())
                {         // Event-Call
                    Tick(this, new TimerEventArgs() { Zeit = currentTimespan });
                }
            };
            _timer.Start();
            isRunning = true;
        }

        public void Stop()
        {
            _timer.Stop();
            // The stop time comes from DateTime.Now, a clock separate from the tick count behind
            // CurrentTimespan.
            stopDateTime = DateTime.Now;
            isRunning = false;
        }

        private DispatcherTimer _timer = new DispatcherTimer();
    
    }

    public class TimerEventArgs : EventArgs
    {
        private TimeSpan zeit;

        public TimeSpan Zeit
        {
            get { return zeit; }
            set { zeit = value; }
        }
    }
}
