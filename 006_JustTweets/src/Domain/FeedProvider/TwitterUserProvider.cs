/*
 * Queries the Twitter Atom search endpoint for one user's tweets and parses each Atom entry into a
 * Tweet. Get strips "@" from the identifier, starts the download through the base class and wraps
 * the pending result in a TwitterFeed of type USER_FEED. Text, author, time and the two links are
 * read from fixed Atom child elements.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace JustTweets.Domain.FeedProvider {
	public class TwitterUserProvider : TwitterFeedProvider {
		public TwitterUserProvider(DownloadClient downloader) : base(downloader) {
			
		}

		public override TwitterFeed Get(string identifier) {
			// Every "@" is removed, so "@beldalio" becomes "beldalio" and the query is
			// "from%3Abeldalio", the URL-encoded "from:beldalio".
			identifier = identifier.Replace("@", "");

			var url = "http://search.twitter.com/search.atom?q=from%3A" + identifier;
			var content = GetAsynchedParsing(url, c => ParseDownloadedContent(c));

			return new TwitterFeed(content, "http://twitter.com/" + identifier, FeedManager.USER_FEED);
		}

		public override string GetTypeName() {
			return "User";
		}

		public override bool IsValidIdentifier(string identifier) {
			// Every identifier is accepted.
			return true;
		}

		public IEnumerable<Tweet> ParseDownloadedContent(string content) {
			var atomNS = (XNamespace)"http://www.w3.org/2005/Atom";

			var doc = XDocument.Parse(content);

			// Select is lazy, so entries become Tweets only when enumerated, which the base
			// class's Reverse does.
			return doc.Descendants(atomNS + "entry")
				.Select(tweet => NewTweet(tweet, atomNS));
		}

		public Tweet NewTweet(XElement tweet, XNamespace atomNS) {
			return Tweet.New(GetTweetText(tweet, atomNS),
						GetTweetUser(tweet, atomNS),
						GetTweetImage(tweet, atomNS), 
						GetTweetLink(tweet, atomNS), 
						GetTweetTime(tweet, atomNS));
		}

		DateTime GetTweetTime(XElement tweet, XNamespace atomNS) {
			// A missing published element gives a null string, and DateTime.Parse throws on it.
			return DateTime.Parse((string)tweet.Element(atomNS + "published"));
		}

		private string GetTweetUser(XElement tweet, XNamespace atomNS) {
			return (string)tweet.Element(atomNS + "author").Element(atomNS + "name");
		}

		string GetTweetText(XElement tweet, XNamespace atomNS) {
			return (string)tweet.Element(atomNS + "title");
		}

		Uri GetTweetImage(XElement tweet, XNamespace atomNS) {
			// The avatar is the first link whose type is image/png.
			var image = GetLinkByType("image/png", tweet, atomNS);
			return new Uri((string)image.Attribute("href"));
		}

		private Uri GetTweetLink(XElement tweet, XNamespace atomNS) {
			var link = GetLinkByType("text/html", tweet, atomNS);
			return new Uri((string)link.Attribute("href"));
		}

		/// <summary>
		/// First throws when no link has the requested type. Reading .Value throws when a link has
		/// no type attribute.
		/// </summary>
		private XElement GetLinkByType(string type, XElement tweet, XNamespace atomNS) {
			var links = tweet.Descendants(atomNS + "link")
				.Where(link => link.Attribute("type").Value == type);

			return links.First();
		}
	}

}
