using System;
using System.Net;
using System.Text;

namespace JustTweets.Domain
{
    public class DownloadClient
    {
        /// <summary>
        /// Downloads in the background; the callback gets the text on the calling thread once it
        /// is there. The taskbar shows the loading, the timer view the outcome.
        /// </summary>
        public void Download(string url, Action<string> callback)
        {
            App.Services.Taskbar.NotifyLoading();
            var client = new WebClient { Encoding = Encoding.UTF8 };
            client.DownloadStringCompleted += (s, e) =>
            {
                var success = e.Error == null && !e.Cancelled;
                App.Services.TimerViewModel.LastDownloadSucceeded(success);
                if (success)
                    callback(e.Result);
            };
            client.DownloadStringAsync(new Uri(url));
        }
    }
}
