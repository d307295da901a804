/*
 * Keeps the column entries shown in the view in step with the feeds held by FeedManager. Columns
 * are added from the bound identifier and feed type index, either by the AddClick command or by
 * AddColumn, which first overwrites those bound values. Removal passes an entry's position in
 * ColumnEntries to FeedManager as the feed index, so both sequences must stay in the same order.
 * After each add or removal, the first remaining entry is marked as primary.
 */
using System.Windows.Input;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System;

using JustTweets.Domain;

namespace JustTweets.ViewModel
{
    public class TweetColumnsVM : INotifyPropertyChanged
    {
        private FeedManager                                     _feeds;

        // Bound values
        public string CurrentIdentifier                         { get; set; }
        public int CurrentSelectedFeedTypeIndex                 { get; set; }
        public ObservableCollection<TweetColumnEntryVM> ColumnEntries { get; private set; }
        public ICommand AddClick                                { get; private set; }


        public TweetColumnsVM(FeedManager feeds)
        {
            _feeds = feeds;
            // An empty handler keeps PropertyChanged non-null, so AddColumn can raise it before a
            // view subscribes.
            PropertyChanged += delegate { };
            SetupBindableProperties();
        }

        private void SetupBindableProperties()
        {
            CurrentSelectedFeedTypeIndex = 0;
            CurrentIdentifier = "@sampleuser";
            ColumnEntries = new ObservableCollection<TweetColumnEntryVM>();
            AddClick = new ActionCommand(o => AddWithEnteredInfo());
        }

        public void Remove(TweetColumnEntryVM tweetColumn)
        {
            // The index is read before removal, because IndexOf would no longer find the entry
            // afterwards.
            int ix = ColumnEntries.IndexOf(tweetColumn);
            ColumnEntries.Remove(tweetColumn);
            _feeds.RemoveFeed(ix);
            MarkFirstColumn();
        }

        public void AddColumn(string id, int type)
        {
            // The bound values are overwritten and announced, so the view shows the added column's
            // id and type, and AddWithEnteredInfo reads them from there.
            RefreshBoundValues(id, type);
            AddWithEnteredInfo();
        }

        private void RefreshBoundValues(string id, int type)
        {
            CurrentIdentifier = id;
            CurrentSelectedFeedTypeIndex = type;
            NotifyPropertyChanged("CurrentIdentifier");
            NotifyPropertyChanged("CurrentSelectedFeedTypeIndex");
        }

        public void AddWithEnteredInfo()
        {
            // A blank or whitespace identifier is ignored, and neither list changes.
            if (!IsNullOrEmptyOrWhiteSpace(CurrentIdentifier))
                AddValidIdentifier();
        }

        private void AddValidIdentifier()
        {
            string type = GetFeedTypeByIndex(CurrentSelectedFeedTypeIndex);

            // An entry is added only when FeedManager accepts the feed, which keeps the two lists
            // aligned. MarkFirstColumn still runs either way.
            if (_feeds.AddFeed(CurrentSelectedFeedTypeIndex, CurrentIdentifier))
                ColumnEntries.Add(TweetColumnEntryVM.New(type, CurrentIdentifier));

            MarkFirstColumn();
        }

        private void MarkFirstColumn()
        {
            // With no entries this yields null, and nothing is marked. Only the current first
            // entry is touched.
            var first = ColumnEntries.FirstOrDefault();
            if (first != null)
                first.MarkAsPrimary();
        }

        private bool IsNullOrEmptyOrWhiteSpace(string s) => string.IsNullOrWhiteSpace(s);
        private string GetFeedTypeByIndex(int index) {
            switch(index)
            {
                case FeedManager.USER_FEED: return "User";
                case FeedManager.LIST_FEED: return "List";
                case FeedManager.SEARCH_FEED: return "Search";
                // Any index other than the three FeedManager constants gives an empty label.
                default: return "";
            }
        }

        private void NotifyPropertyChanged(string property) => PropertyChanged(this, new PropertyChangedEventArgs(property));
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
