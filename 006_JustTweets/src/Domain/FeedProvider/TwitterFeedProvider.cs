/*
 * Base class for feed providers: it starts a download and returns a hook that sets where the
 * parsed tweets are delivered.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace JustTweets.Domain.FeedProvider {
	public abstract class TwitterFeedProvider {
		public TwitterFeedProvider(DownloadClient dlc) {
			_downloader = dlc;
		}

		DownloadClient _downloader;

		/// <summary>
		/// The download starts at once. Parsed tweets are reversed and then passed to whatever
		/// callback the returned action last set; until one is set, the no-op above receives them.
		/// </summary>
		protected Action<Action<IEnumerable<Tweet>>> GetAsynchedParsing(string url, Func<string, IEnumerable<Tweet>> parseFunction) {
			Action<IEnumerable<Tweet>> returns = (t) => {
				//do nothing
			};

			_downloader.Download(url, r => returns(parseFunction(r).Reverse()));

			return r => {
				returns = r;
			};
		}

		public abstract TwitterFeed Get(string identifier);
		public abstract bool IsValidIdentifier(string identifier);
		public abstract string GetTypeName();
	}
}
