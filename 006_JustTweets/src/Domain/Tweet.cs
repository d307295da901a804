/*
 * Holds one tweet as an immutable value whose fields are set only through New. New decodes basic
 * HTML entities in the title and user name, while the image, link and date pass through unchanged.
 */
using System;

namespace JustTweets.Domain
{
	public class Tweet
	{
		public string Title { get; private set; }
		public string User {get; private set;}
		public Uri Image { get; private set; }
		public Uri Link { get; private set; }
		public DateTime Date { get; private set; }

		public static Tweet New(string title, string user, Uri image, Uri link, DateTime time)
		{
			return new Tweet()
			{
				Title = Normalized(title),
				User = Normalized(user),
				Date = time,
				Image = image,
				Link = link
			};
		}
		/// <summary>
		/// Only these five named entities are handled; numeric ones such as "&amp;#39;" stay as
		/// they are.
		/// </summary>
		private static string Normalized(string text)
		{
			text = text.Replace("&quot;", "\"");
			text = text.Replace("&apos;", "'");
			text = text.Replace("&gt;", ">");
			text = text.Replace("&lt;", "<");
			// "&amp;" is decoded last so that "&amp;lt;" becomes the text "&lt;" rather than "<".
			text = text.Replace("&amp;", "&");
			return text;
		}
	}
}
