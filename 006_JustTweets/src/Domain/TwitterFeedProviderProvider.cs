/*
 * Builds one provider for each feed kind, all sharing the same DownloadClient, and FeedUpdater
 * picks among them by feed type.
 */
using System.Collections.Generic;
using JustTweets.Domain.FeedProvider;

namespace JustTweets.Domain {
	public class TwitterFeedProviderProvider {
		public TwitterFeedProvider List { get; private set; }
		public TwitterFeedProvider User { get; private set; }
		public TwitterFeedProvider Search { get; private set; }

		public TwitterFeedProviderProvider(DownloadClient dlc) {
			List = new TwitterListProvider(dlc);
			User = new TwitterUserProvider(dlc);
			Search = new TwitterSearchProvider(dlc);
		}
	}
}
