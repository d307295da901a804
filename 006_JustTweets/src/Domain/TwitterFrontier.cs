/*
 * Wraps a provider set built from a DownloadClient. Callers choose one provider with a selector
 * such as t => t.User, then fetch a feed, validate an id, or report an invalid id. The selector is
 * run afresh on the same provider set for each call.
 */
using System;
using JustTweets;
using JustTweets.Domain.FeedProvider;
using System.Windows;

namespace JustTweets.Domain
{
    public class TwitterFrontier
    {
        TwitterFeedProviderProvider _twitterFeeds;

        public TwitterFrontier(DownloadClient dlc)
        {
            _twitterFeeds = new TwitterFeedProviderProvider(dlc);
        }

        public TwitterFeed GetTweetsFrom(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            return feedType(_twitterFeeds).Get(id);
        }

        public bool IsValidIdentifier(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            return feedType(_twitterFeeds).IsValidIdentifier(id);
        }

        public void NotifyInvalidIdentifier(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            var typeName = feedType(_twitterFeeds).GetTypeName();
            // The provider's type name appears in both the message text and the dialog title, and
            // the call waits until the user closes the dialog.
            MessageBox.Show(String.Format("\"{0}\" is not a valid {1} identifier.", id, typeName), "Invalid " + typeName, MessageBoxButton.OK, MessageBoxImage.Hand);
        }
    }
}
