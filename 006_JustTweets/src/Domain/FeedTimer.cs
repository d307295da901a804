/*
 * Drives the periodic feed refresh with a WPF dispatcher timer and picks the refresh interval from
 * the power source and battery level. The constructor creates a timer that is already running at
 * one minute. It then adds an empty handler so TimerChanged can be raised without a null check.
 * Finally it subscribes to power events and applies the current battery state once. A new interval
 * goes into _desiredInterval and reaches the timer only at the next tick, except on AC, where it
 * is applied at once and the timer restarted. Each tick asks the refresh service to update the
 * columns.
 */
using System;
using System.Windows.Threading;
using Microsoft.WindowsAPICodePack.ApplicationServices;

namespace JustTweets.Domain
{
    public class FeedTimer
    {
        DispatcherTimer _dtimer;
        TimeSpan _desiredInterval;
        public event Action TimerChanged;

        public int DesiredIntervalInMinutes
        {
            get
            {
                // Minutes is the minutes component, not TotalMinutes. It equals the whole interval
                // only while that stays under an hour, which holds for the 1 to 15 minute values
                // set here.
                return _desiredInterval.Minutes;
            }
        }

        public bool TimerEnabled
        {
            get
            {
                return _dtimer.IsEnabled;
            }
        }

        public FeedTimer()
        {
            SetupTimer();
            SetupEvents();
            SetupPowerManagement();
        }

        private void SetupTimer()
        {
            _desiredInterval = TimeSpan.FromMinutes(1);
            _dtimer = _desiredInterval.EveryDo(TimerUpAction);
        }

        private void SetupEvents()
        {
            TimerChanged += () => { };
        }

        private void SetupPowerManagement()
        {
            PowerManager.PowerSourceChanged += (_, __) => BatteryStatusChanged();
            PowerManager.BatteryLifePercentChanged += (_, __) => BatteryStatusChanged();
            BatteryStatusChanged();
        }

        private void BatteryStatusChanged()
        {
            // The conditions are checked from lowest battery upward. For example, on battery at
            // 25% the first two tests fail and the interval becomes 10 minutes; at 50% or more it
            // is 3 minutes. A power source that is neither battery nor AC changes nothing.
            if (PowerManager.PowerSource == PowerSource.Battery && PowerManager.BatteryLifePercent < 10)
                StopRefreshing();
            else if (PowerManager.PowerSource == PowerSource.Battery && PowerManager.BatteryLifePercent < 20)
                RefreshEveryMinutes(15);
            else if (PowerManager.PowerSource == PowerSource.Battery && PowerManager.BatteryLifePercent < 30)
                RefreshEveryMinutes(10);
            else if (PowerManager.PowerSource == PowerSource.Battery && PowerManager.BatteryLifePercent < 50)
                RefreshEveryMinutes(5);
            else if (PowerManager.PowerSource == PowerSource.Battery)
                RefreshEveryMinutes(3);
            else if (PowerManager.PowerSource == PowerSource.AC)
                RefreshEveryMinute();
        }

        private void StopRefreshing()
        {
            // _desiredInterval is left as it was, so DesiredIntervalInMinutes still reports the
            // last interval while the timer is off.
            _dtimer.IsEnabled = false;
            NotifyChanges();
        }

        private void RefreshEveryMinute()
        {
            RefreshEveryMinutes(1);
            // The interval is applied and the timer restarted at once, so the one-minute wait
            // counts from now instead of finishing a longer battery interval first.
            UpdateTimerIntervalNow();
            _dtimer.Stop();
            _dtimer.Start();

        }

        private void RefreshEveryMinutes(int minutes)
        {
            _desiredInterval = TimeSpan.FromMinutes(minutes);
            // This re-enables the timer after StopRefreshing. The running interval is untouched,
            // so the new value only takes effect at the following tick.
            if (!_dtimer.IsEnabled)
                _dtimer.IsEnabled = true;
            NotifyChanges();
        }

        private void NotifyChanges()
        {
            TimerChanged();
        }

        private void TimerUpAction()
        {
            // The pending interval is copied before refreshing, so the next wait uses the latest
            // battery-based value.
            UpdateTimerIntervalNow();
            App.Services.Refresh.UpdateColumns();
            
        }

        private void UpdateTimerIntervalNow()
        {
            _dtimer.Interval = _desiredInterval;
        }
    }
}
