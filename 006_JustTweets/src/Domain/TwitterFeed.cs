using System;
using System.Collections.Generic;

namespace JustTweets.Domain
{
    /// <summary>
    /// A feed whose tweets are being downloaded; WhenAvailable hands them on once they are there.
    /// </summary>
    public class TwitterFeed
    {
        private readonly Action<Action<IEnumerable<Tweet>>> _loader;

        public TwitterFeed(Action<Action<IEnumerable<Tweet>>> loader, string url, int feedType)
        {
            _loader = loader;
            Url = url;
            FeedType = feedType;
        }

        public string Url { get; private set; }
        public int FeedType { get; private set; }

        public void WhenAvailable(Action<IEnumerable<Tweet>> tweetsAvailable)
        {
            _loader(tweetsAvailable);
        }
    }
}
