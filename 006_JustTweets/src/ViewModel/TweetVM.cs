/*
 * Display model for a single tweet. From copies a domain Tweet's fields into strings for binding
 * and keeps the tweet's time for comparisons. The parameterless constructor fills placeholder
 * values.
 */
using System;
using JustTweets.Domain;
using System.Diagnostics;

namespace JustTweets.ViewModel {
	public class TweetVM  {
		public string ImageUrl { get; private set; }
		public string UserName { get; private set; }
		public string TweetText { get; private set; }
		public string TimeAndDate { get; private set; }
		public string Link { get; private set; }

		private DateTime _time;

		/// <summary>
		/// From uses this constructor and then overwrites every value through its initializer.
		/// </summary>
		public TweetVM() {
			ImageUrl = "";
			UserName = "DESIGN DATA";
			TweetText = "dj fhsdj fha sdjf dsah0 jfs adhfjk shd dsjfhd jkf dsafh 0j ad skfh asdj kfh";
			TimeAndDate = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString();
			Link = "http://www.twitter.com/";
			_time = DateTime.Now;
		}

		public void OpenInBrowser() {
			Uri uri;
			// Only absolute http or https links are opened; any other link is ignored.
			if (Uri.TryCreate(Link, UriKind.Absolute, out uri)
				&& (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps))
				Process.Start(uri.AbsoluteUri);
		}

		public bool IsOlderThan(DateTime time) {
			// Equal times count as not older.
			return _time < time;
		}

		public static TweetVM From(Tweet tweet) {
			return new TweetVM {
				ImageUrl = tweet.Image.ToString(),

				Link = tweet.Link.ToString(),
				TweetText = tweet.Title,
				UserName = tweet.User,
				TimeAndDate = GetTimeAndDate(tweet.Date),
				_time = tweet.Date
			};
		}

		private static string GetTimeAndDate(DateTime dateTime) {
			return dateTime.ToShortDateString() + " " + dateTime.ToShortTimeString();
		}
	}
}
