/*
 * Turns the HTML of a Twitter list page into Tweet objects using string splits and regular
 * expressions. Get splits a "user/list" identifier, builds the page address and passes
 * GetTweetsFromHtml to the inherited GetAsynchedParsing as the parser. The HTML is cut at each
 * "<li class=\"", and only chunks that hold the entry-content marker are kept. Five regexes then
 * pull one Tweet field each from every chunk, and the tweets are produced lazily as the sequence
 * is enumerated.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace JustTweets.Domain.FeedProvider
{
	public class TwitterListProvider : TwitterFeedProvider
	{
		/// <summary>
		/// Each of the first five patterns covers the whole chunk with (.|\n)* on both sides, so
		/// Replace with "$3" reduces the chunk to its third group; when a marker is absent nothing
		/// matches and Replace returns the chunk unchanged.
		/// </summary>
		Regex rGetTweetText;
		Regex rGetTweetUser;
		Regex rGetTweetImage;
		Regex rGetTweetLink;
		Regex rGetTweetTime;
		Regex rGetTweetTimeFormat;
		public TwitterListProvider(DownloadClient downloader) : base(downloader)
		{
		  	rGetTweetText = new Regex("(.|\n)*class=\"entry-content\"(.*?)>((.|\n)*?)</span>(.|\n)*", GetRegexOptions());
			rGetTweetUser = new Regex("(.|\n)*class=\"tweet-url screen-name\"(.*?)>(.*?)<(.|\n)*", GetRegexOptions());
			rGetTweetImage = new Regex("(.|\n)*class=\"photo fn\"(.*?)src=\"(.*?)\"(.|\n)*", GetRegexOptions());
			rGetTweetLink = new Regex("(.|\n)*class=\"entry-date\"(.*?)href=\"(.*?)\"(.|\n)*", GetRegexOptions());
			rGetTweetTime = new Regex("(.|\n)*class=\"published timestamp\"(.*?)data=\"(.*?)\"(.|\n)*", GetRegexOptions());
			rGetTweetTimeFormat = new Regex("{time:'\\D\\D\\D (\\D\\D\\D) (\\d\\d) (\\d\\d):(\\d\\d):(\\d\\d) \\+0000 (\\d\\d\\d\\d)'}", GetRegexOptions());

		}




		/// <summary>
		/// Called from the constructor, so an override runs before any subclass constructor body.
		/// </summary>
		protected virtual RegexOptions GetRegexOptions()
		{
			return RegexOptions.Compiled;
		}

		public override TwitterFeed Get(string identifier)
		{
			// Splits at the first "/", so "@bob/friends" gives user "@bob" and list "friends"; the
			// identifier is expected to have passed IsValidIdentifier.
			int separatorIndex = identifier.IndexOf("/");
			string user = identifier.Substring(0, separatorIndex);
			string list = identifier.Substring(separatorIndex + 1);

			return GetUserList(user, list);
		}

		public override string GetTypeName()
		{
			return "List";
		}
		public override bool IsValidIdentifier(string identifier)
		{
			return identifier.Contains("/");
		}

		private TwitterFeed GetUserList(string user, string list)
		{

			string address = string.Format("http://twitter.com/{0}/{1}", user.Replace("@",""), list);
			var loader = GetAsynchedParsing(address, m => GetTweetsFromHtml(m));

			return new TwitterFeed(loader,address, FeedManager.LIST_FEED);
			


		}

		protected IEnumerable<Tweet> GetTweetsFromHtml(string html)
		{
			var updates = GetUpdates(html);

			foreach (var u in updates)
				yield return NewTweet(u);
		}
		private Tweet NewTweet(string update)
		{
			return Tweet.New(GetTweetText(update), GetTweetUser(update),
							 GetTweetImage(update), GetTweetLink(update), GetTweetTime(update));
		}
		private string GetTweetText(string update)
		{

			string text = rGetTweetText.Replace(update, "$3");
			// Removes every tag, so "<a href='x'>link</a> text" becomes "link text"; entities are
			// decoded later in Tweet.New.
			return Regex.Replace(text, "<(.*?)>", "");
		}
		private string GetTweetUser(string update)
		{
			return rGetTweetUser.Replace(update, "$3");
		}
		private Uri GetTweetImage(string update)
		{
			string link = rGetTweetImage.Replace(update, "$3");
			return new Uri(link);
		}
		private Uri GetTweetLink(string update)
		{

			string link = rGetTweetLink.Replace(update, "$3");
			return new Uri(link);
		}
		private DateTime GetTweetTime(string update)
		{
			string time = rGetTweetTime.Replace(update, "$3");

			//{time:'Fri Mar 23 13:26:17 +0000 2012'}


			time = rGetTweetTimeFormat.Replace(time, "$2 $1 $6 $3:$4:$5");
			 // The format regex has turned "{time:'Fri Mar 23 13:26:17 +0000 2012'}" into "23 Mar
			 // 2012 13:26:17", dropping the day name and offset; ToLocalTime treats this
			 // Unspecified value as UTC.
			 return DateTime.ParseExact(time, "dd MMM yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture).ToLocalTime() ;
		}

		private IEnumerable<string> GetUpdates(string list)
		{
			string textMark = "class=\"entry-content\"";
			return GetUpdateSplit(list).Where(
				u => u.Contains(textMark));
		}

		private string[] GetUpdateSplit(string list)
		{

			// RemoveEmptyEntries drops the empty piece produced when the text starts with the
			// delimiter; the first piece holds the page before any list item and is filtered out
			// by GetUpdates unless it has the marker.
			return list.Split(new string[] { "<li class=\"" }, StringSplitOptions.RemoveEmptyEntries);

		}



	}
}
