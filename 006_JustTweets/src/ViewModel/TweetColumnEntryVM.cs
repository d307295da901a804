/*
 * View model for one entry in the settings column list. It holds the identifier and feed-type
 * label, removes itself from the settings view model through RemoveClick, and can switch its font
 * weight to mark itself as primary.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace JustTweets.ViewModel {
	public class TweetColumnEntryVM : INotifyPropertyChanged {
		public FontWeight PrimaryFontWeight { get; private set; }
		public ICommand RemoveClick { get; private set; }

		public string Identifier { get; set; }
		public string SelectedFeedType { get; set; }

		public static TweetColumnEntryVM New(string selectedFeedType, string id) {
			return new TweetColumnEntryVM {
				Identifier = id,
				SelectedFeedType = selectedFeedType
			};
		}

		public TweetColumnEntryVM() {
			// The empty handler lets MarkAsPrimary raise the event without a null check.
			PropertyChanged += delegate { };
			PrimaryFontWeight = FontWeights.Light;
			RemoveClick = new ActionCommand(o => Remove());
		}

		public void Remove() {
			App.Services.SettingsViewModel.Remove(this);
		}

		public void MarkAsPrimary() {
			PrimaryFontWeight = FontWeights.Medium;
			// Raising the event lets bindings pick up the new weight, since the property has no
			// notifying setter.
			PropertyChanged(this, new PropertyChangedEventArgs("PrimaryFontWeight"));
		}

		public event PropertyChangedEventHandler PropertyChanged;
	}
}
