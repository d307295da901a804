/*
 * Wraps a FeedTimer for data binding and tracks the time and outcome of the latest refresh
 * attempt. The timer's TimerChanged event is relayed as change notifications for Interval and
 * Enabled. Callers report each download result through LastDownloadSucceeded, which updates
 * LastRefresh and forwards the result to the taskbar.
 */
using System;
using System.ComponentModel;

using JustTweets.Domain;

namespace JustTweets.ViewModel
{
    public class TimerVM : INotifyPropertyChanged
    {
        private FeedTimer       _timer;
        private bool            _lastRefreshTrySuccess;
        private DateTime        _lastRefreshTry;

        public string           Interval => _timer.DesiredIntervalInMinutes.ToString();
        public bool             Enabled => _timer.TimerEnabled;
        public string           LastRefresh => $"Last refresh at {_lastRefreshTry.ToShortTimeString()} was {(_lastRefreshTrySuccess ? "" : "not ")}successful.";

        public TimerVM(FeedTimer timer)
        {
            // SetupTimer must run first, because SetupEvents subscribes to _timer.
            SetupTimer(timer);
            SetupEvents();
        }

        private void SetupTimer(FeedTimer timer)
        {
            // The empty handler keeps PropertyChanged non-null, so PropertyJustChanged can raise
            // it before any view subscribes.
            PropertyChanged += (_, __) => { };
            _timer = timer;
            _lastRefreshTrySuccess = true;
            _lastRefreshTry = DateTime.Now;
        }

        private void SetupEvents()
        {
            _timer.TimerChanged += () =>
            {
                PropertyJustChanged("Interval");
                PropertyJustChanged("Enabled");
            };
        }

        public void LastDownloadSucceeded(bool success)
        {
            // The time is stamped whether or not the download worked; for example, false makes
            // LastRefresh read "...was not successful."
            _lastRefreshTrySuccess = success;
            _lastRefreshTry = DateTime.Now;
            PropertyJustChanged("LastRefresh");
            App.Services.Taskbar.NotifySuccess(success);
        }

        private void PropertyJustChanged(string prop) => PropertyChanged(this, new PropertyChangedEventArgs(prop));
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
