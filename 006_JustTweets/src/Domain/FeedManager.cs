/*
 * Keeps the feed columns and their saved copy in step. New columns go through the settings view
 * model, and AddFeed uses HandleFeedType to send a feed type code to the matching
 * column-controller method. Persist writes each column's feed type and header through Persistence.
 * It does nothing while saved columns are being loaded, because _initPhase is set for the length
 * of that load. Failures in loading and saving are caught and shown in an error message box.
 */
using System;
using JustTweets.ViewModel;
using System.Windows;
using System.Linq;

namespace JustTweets.Domain {
	public class FeedManager {
		public const int USER_FEED = 0;
		public const int LIST_FEED = 1;
		public const int SEARCH_FEED = 2;

		/// <summary>
		/// Reads and writes the column list in the user's app-data file.
		/// </summary>
		Persistence _remembering; 

		public FeedManager() {
			_remembering = new Persistence();
		}

		public void AddDefault() {
			App.Services.SettingsViewModel.AddColumn("@beldalio", USER_FEED);
			App.Services.SettingsViewModel.AddColumn("@beldalio/news", LIST_FEED);
			App.Services.SettingsViewModel.AddColumn("#mix11", SEARCH_FEED);
		}

		/// <summary>
		/// True only while LoadAndAddColumns runs, so GetAndSaveColumns does not rewrite the file
		/// with a half-loaded column list.
		/// </summary>
		bool _initPhase;

		public void AddSavedFeeds() {
			try {
				LoadAndAddColumns();
			}
			catch(Exception) {
				MessageBox.Show("Your saved columns could not be loaded.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		private void LoadAndAddColumns() {
			_initPhase = true;
			try {
				LoadAndAddColumnsAsInit();
			}
			finally {
				// Cleared also when loading fails, so later changes are saved again.
				_initPhase = false;
			}
		}

		private void LoadAndAddColumnsAsInit() {
			// Item1 is the feed type and Item2 the identifier, the same order in which
			// GetAndSaveColumnsButNotWhileInit builds the tuples it saves.
			foreach (var c in _remembering.Load()) 
				App.Services.SettingsViewModel.AddColumn(c.Item2, c.Item1);
		}

		public bool AddFeed(int feedType, string id) {
			return HandleFeedType(feedType,
				           () => App.Services.ColumnController.AddTweetsUser(id),
				           () => App.Services.ColumnController.AddTweetsList(id),
				           () => App.Services.ColumnController.AddTweetsSearch(id));
		}

		public T HandleFeedType<T>(int feedType, Func<T> isUser, Func<T> isList, Func<T> isSearch) {
			switch (feedType) {
				case USER_FEED: return isUser();
				case LIST_FEED: return isList();
				case SEARCH_FEED: return isSearch();
				// An unknown code gives default(T), so AddFeed returns false and a reference-typed
				// T gives null.
				default: return default(T);
			}
		}

		public void RemoveFeed(int columnIndex) {
			App.Services.ColumnController.RemoveFeed(columnIndex);
			// Saving after the removal makes the stored file match the columns that remain.
			Persist();
		}

		public void Persist() {
			try {
				GetAndSaveColumns();
			}
			catch (Exception) {
				MessageBox.Show("Your column could not be saved. It will not be there after you restart the application.", "Error", MessageBoxButton.OK, MessageBoxImage.Error);
			}
		}

		private void GetAndSaveColumns() {
			if (!_initPhase)
				GetAndSaveColumnsButNotWhileInit();
		}

		private void GetAndSaveColumnsButNotWhileInit() {
			var columnVMs = App.Services.ColumnController.Columns;
			var columns = from column in columnVMs
						  select Tuple.Create(column.FeedType, column.Header);

			_remembering.Save(columns);
		}
	}
}
