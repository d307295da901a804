/*
 * Refreshes every open column. For each column it asks the Twitter service for a feed, picking the
 * provider by the column's feed type and using the header as the identifier. When the tweets
 * arrive, only those newer than the column's latest tweet are wrapped in TweetVMs and added.
 */
using System.Collections.Generic;
using System.Linq;
using JustTweets.Domain.FeedProvider;
using System.Windows;
using JustTweets.ViewModel;

namespace JustTweets.Domain {
	public class FeedUpdater {
		public void UpdateColumns() {
			foreach (var c in App.Services.ColumnController.Columns)
				RefreshColumn(c);
		}

		private void RefreshColumn(TweetsColumn column) {
			var feed = GetTwitterFeed(column);
			PublishTweetsFromFeed(column, feed);
		}

		//add to column
		private void PublishTweetsFromFeed(TweetsColumn column, TwitterFeed feed) {
			// Delivery happens later, when the feed's data becomes available, not during
			// UpdateColumns.
			feed.WhenAvailable(ts => {
				AddTweetsToColumn(ts, column);
			});
		}

		private TwitterFeed GetTwitterFeed(TweetsColumn column) {
			// The header doubles as the feed identifier, for example "@beldalio/news" for a list
			// column.
			return App.Services.Twitter.GetTweetsFrom(p => GetFeedProvider(p, column.FeedType), column.Header);
		}

		private void AddTweetsToColumn(IEnumerable<Tweet> tweets, TweetsColumn column) {
			column.AddTweets(
				OnlyNewerTweets(tweets, column)
					.Select(t => TweetVM.From(t)));
		}

		private IEnumerable<Tweet> OnlyNewerTweets(IEnumerable<Tweet> tweets, TweetsColumn column) {
			// An empty column takes every tweet. If the latest tweet is at 10:00, tweets at 9:59
			// and 10:00 are dropped and one at 10:01 is kept, because IsOlderThan uses a strict
			// comparison.
			return tweets.Where(tweet => column.LatestTweet == null || column.LatestTweet.IsOlderThan(tweet.Date));
		}

		private TwitterFeedProvider GetFeedProvider(TwitterFeedProviderProvider provider, int feedType) {
			return App.Services.Feeds.HandleFeedType(feedType,
									   () => provider.User,
									   () => provider.List,
									   () => provider.Search);
		}
	}
}
