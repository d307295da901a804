using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace JustTweets.ViewModel
{
    /// <summary>
    /// One column of tweets, the newest on top.
    /// </summary>
    public class TweetsColumn
    {
        public TweetsColumn(string header, string url, int feedType)
        {
            Header = header;
            Url = url;
            FeedType = feedType;
            Tweets = new ObservableCollection<TweetVM>();
        }

        public string Header { get; private set; }
        public string Url { get; private set; }
        public int FeedType { get; private set; }
        public ObservableCollection<TweetVM> Tweets { get; private set; }
        public TweetVM LatestTweet { get; private set; }

        /// <summary>
        /// The tweets come oldest first, so the last one added is the latest.
        /// </summary>
        public void AddTweets(IEnumerable<TweetVM> tweets)
        {
            foreach (var tweet in tweets)
            {
                Tweets.Insert(0, tweet);
                LatestTweet = tweet;
            }
        }
    }
}
