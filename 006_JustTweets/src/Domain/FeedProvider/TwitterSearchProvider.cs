/*
 * Fetches Twitter search results as an Atom feed and maps each entry to a Tweet. Get escapes the
 * query, points the download at the search.atom endpoint and pairs the loader with a twitter.com
 * search link. ParseDownloadedContent reads the Atom entries lazily, and each Tweet field comes
 * from one child element or from the first link of a given MIME type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
namespace JustTweets.Domain.FeedProvider
{
    public class TwitterSearchProvider : TwitterFeedProvider
    {
        public TwitterSearchProvider(DownloadClient downloader)
            : base(downloader)
        {
        }

        public override TwitterFeed Get(string identifier)
        {
        	// The query is URL-encoded, so "#wpf" is sent as "%23wpf" and "&" or "+" stay part of
        	// it. The returned link uses the same encoded text.
        	identifier = Uri.EscapeDataString(identifier);
        		
			string address = "http://search.twitter.com/search.atom?q=" + identifier;


			var loader = GetAsynchedParsing(address, m => ParseDownloadedContent(m));

			return new TwitterFeed(loader, "http://twitter.com/#search?q=" + identifier, FeedManager.SEARCH_FEED);
        }
        public override string GetTypeName()
        {
            return "Search";
        }
        public override bool IsValidIdentifier(string identifier)
        {
            // Any string is accepted as a search query.
            return true;
        }


        public IEnumerable<Tweet> ParseDownloadedContent(string content)
        {
            XDocument xdoc = XDocument.Parse(content);
            XNamespace atomNS = "http://www.w3.org/2005/Atom";

            // Select is lazy, so entries become Tweets only when the result is enumerated, and a
            // malformed entry fails at that point rather than here.
            return xdoc.Descendants(atomNS + "entry").Select(tweet => NewTweet(tweet, atomNS));
        }

		public Tweet NewTweet(XElement tweet, XNamespace atomNS)
		{

			return Tweet.New(GetTweetText(tweet, atomNS), GetTweetUser(tweet, atomNS),
							 GetTweetImage(tweet, atomNS), GetTweetLink(tweet, atomNS), GetTweetTime(tweet, atomNS));
		}
		private DateTime GetTweetTime(XElement tweet, XNamespace atomNS)
		{
			
			// DateTime.Parse uses the current culture; a timestamp with a UTC suffix comes back
			// converted to local time.
			return DateTime.Parse((string)tweet.Element(atomNS + "published"));
		}

		private string GetTweetUser(XElement tweet, XNamespace atomNS)
        {
			return (string)tweet.Element(atomNS + "author").Element(atomNS + "name");
        }
		
		private string GetTweetText(XElement tweet, XNamespace atomNS)
        {
			return (string)tweet.Element(atomNS + "title");
        }
		private Uri GetTweetImage(XElement tweet, XNamespace atomNS)
		{
			// The avatar is the entry's first link of type image/png.
			var imgE =  GetLinkByType("image/png", tweet, atomNS);
						
			return new Uri((string)imgE.Attribute("href"));
		}
		private Uri GetTweetLink(XElement tweet, XNamespace atomNS)
		{
			var link = GetLinkByType("text/html", tweet, atomNS);
			return new Uri((string)link.Attribute("href"));
		}

		private XElement GetLinkByType(string type, XElement tweet, XNamespace atomNS)
		{
			// First throws InvalidOperationException when no link of the requested type exists,
			// which fails that entry.
			var links = tweet.Descendants(atomNS + "link").Where(link => link.Attribute("type").Value == type);

			return links.First();
		}
    }
}
