/*
 * Exercises the JustTweets domain layer on fixed strings rather than downloads. The user and
 * search providers parse an Atom feed, the list provider parses a list page's HTML, and Tweet.New
 * decodes entities. The tests also check which identifiers each provider accepts, save and load
 * columns through Persistence, and check how FeedManager picks among the three feed types.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using JustTweets.Domain;
using JustTweets.Domain.FeedProvider;
using Xunit;

namespace JustTweets.Tests
{
    public class DomainTests
    {
        /// <summary>
        /// The two entries put their links in opposite order, so links must be picked by their type
        /// attribute and not by position; the doubly escaped &amp;amp;amp; must come out as a
        /// single &amp; after XML parsing and entity decoding.
        /// </summary>
        const string AtomFeed = @"<feed xmlns='http://www.w3.org/2005/Atom'>
  <entry>
    <published>2011-04-12T11:45:00Z</published>
    <title>Columns &amp;amp; glass</title>
    <link type='text/html' href='http://twitter.com/beldalio/statuses/3' />
    <link type='image/png' href='http://a0.twimg.com/beldalio.png' />
    <author><name>beldalio (Beldalio)</name></author>
  </entry>
  <entry>
    <published>2011-04-12T09:15:00Z</published>
    <title>Getting ready</title>
    <link type='image/png' href='http://a0.twimg.com/beldalio.png' />
    <link type='text/html' href='http://twitter.com/beldalio/statuses/1' />
    <author><name>beldalio (Beldalio)</name></author>
  </entry>
</feed>";

        /// <summary>
        /// One status item and one other li; only the status item may become a tweet, its inner
        /// link markup must be dropped, and its time of 08:05 exists only in the data attribute,
        /// not in the shown text 13 Apr.
        /// </summary>
        const string ListPage = @"<html><body><ol class=""statuses"">
<li class=""status"">
<img class=""photo fn"" src=""http://a0.twimg.com/wpfteam.png"" />
<a class=""tweet-url screen-name"" href=""http://twitter.com/wpfteam"">wpfteam</a>
<span class=""entry-content"">Samples: <a href=""http://example.com/"">taskbar</a> &lt;progress&gt;</span>
<a class=""entry-date"" href=""http://twitter.com/wpfteam/statuses/4""><span class=""published timestamp"" data=""{time:'Wed Apr 13 08:05:00 +0000 2011'}"">13 Apr</span></a>
</li>
<li class=""navigation"">no tweet here</li>
</ol></body></html>";

        /// <summary>
        /// Subclass that lets the test call GetTweetsFromHtml directly on the fixed page.
        /// </summary>
        class ListParser : TwitterListProvider
        {
            public ListParser() : base(new DownloadClient()) { }
            public IEnumerable<Tweet> Parse(string html) { return GetTweetsFromHtml(html); }
        }

        [Fact]
        public void UserAndSearchProvidersParseAtomEntriesWithTheirTypedLinks()
        {
            // Both providers take the Atom format, so both are run through the same assertions.
            var parsers = new Func<string, IEnumerable<Tweet>>[]
            {
                new TwitterUserProvider(new DownloadClient()).ParseDownloadedContent,
                new TwitterSearchProvider(new DownloadClient()).ParseDownloadedContent
            };
            foreach (var parse in parsers)
            {
                var tweets = parse(AtomFeed).ToList();

                Assert.Equal(new[] { "Columns & glass", "Getting ready" }, tweets.Select(t => t.Title));
                // User keeps the whole author name, with the part in parentheses included.
                Assert.Equal("beldalio (Beldalio)", tweets[0].User);
                Assert.Equal(new Uri("http://twitter.com/beldalio/statuses/1"), tweets[1].Link);
                Assert.Equal(new Uri("http://a0.twimg.com/beldalio.png"), tweets[1].Image);
                // Compared after ToUniversalTime, so the check holds whatever local time zone the
                // machine has.
                Assert.Equal(new DateTime(2011, 4, 12, 11, 45, 0, DateTimeKind.Utc), tweets[0].Date.ToUniversalTime());
            }
        }

        [Fact]
        public void ListProviderParsesEachStatusOfTheListPage()
        {
            var tweet = new ListParser().Parse(ListPage).Single();

            // The anchor inside entry-content is dropped, and &lt; and &gt; are decoded.
            Assert.Equal("Samples: taskbar <progress>", tweet.Title);
            Assert.Equal("wpfteam", tweet.User);
            Assert.Equal(new Uri("http://a0.twimg.com/wpfteam.png"), tweet.Image);
            Assert.Equal(new Uri("http://twitter.com/wpfteam/statuses/4"), tweet.Link);
            Assert.Equal(new DateTime(2011, 4, 13, 8, 5, 0, DateTimeKind.Utc), tweet.Date.ToUniversalTime());
        }

        [Fact]
        public void TweetDecodesEntitiesWithAmpersandLast()
        {
            // &amp;lt; must end as &lt;: if &amp; were decoded before &lt;, the result would be
            // decoded again into a bare <.
            var tweet = Tweet.New("&quot;a&quot; &apos;b&apos; &lt;c&gt; &amp;lt;", "x &amp; y", null, null, DateTime.Now);

            Assert.Equal("\"a\" 'b' <c> &lt;", tweet.Title);
            Assert.Equal("x & y", tweet.User);
        }

        [Fact]
        public void OnlyListIdentifiersNeedAnOwnerAndAListName()
        {
            // Only the list provider rejects a bare name; it needs the owner/list form, as in
            // @beldalio/news.
            var downloader = new DownloadClient();

            Assert.True(new TwitterListProvider(downloader).IsValidIdentifier("@beldalio/news"));
            Assert.False(new TwitterListProvider(downloader).IsValidIdentifier("beldalio"));
            Assert.True(new TwitterUserProvider(downloader).IsValidIdentifier("beldalio"));
            Assert.True(new TwitterSearchProvider(downloader).IsValidIdentifier("#mix11 wpf"));
        }

        [Fact]
        public void ColumnsAreSavedAndLoadedInOrderAndUnknownFeedTypesGiveNothing()
        {
            // Persistence keeps its file in the user's application data folder (Mono: XDG_CONFIG_HOME).
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()));
            // Each tuple pairs an integer with an identifier; the integers are not in ascending
            // order, so the round trip checks that Load keeps the saved order.
            var columns = new[] { Tuple.Create(2, "#mix11"), Tuple.Create(0, "@beldalio"), Tuple.Create(1, "@beldalio/news") };

            // A fresh folder has no saved file, and Load then gives an empty result instead of
            // failing.
            Assert.Empty(new Persistence().Load());
            new Persistence().Save(columns);
            Assert.Equal(columns, new Persistence().Load());

            var feeds = new FeedManager();
            // HandleFeedType runs whichever of the three functions matches the type and returns
            // its result; for unknown types such as 3 or -1 it gives the result type's default,
            // null for string and false for bool.
            Assert.Equal("search", feeds.HandleFeedType(FeedManager.SEARCH_FEED, () => "user", () => "list", () => "search"));
            Assert.Null(feeds.HandleFeedType(3, () => "user", () => "list", () => "search"));
            Assert.False(feeds.HandleFeedType(-1, () => true, () => true, () => true));
        }
    }
}
