/*
 * Manages the tweet columns shown in a WPF Grid, keeping a list of TweetsColumn objects in step
 * with the grid's column indexes. Register must supply the grid before any add or remove, since
 * the constructor leaves _grid null. An add validates the id through TwitterFrontier and fetches
 * the feed. It then builds a column through TweetsColumnFactory, fills it when tweets arrive,
 * stores it and persists the feeds. A removal drops the list entry, the grid children and
 * definition for that index, then shifts later children left so indexes stay contiguous.
 * FadingHelper provides small visibility and opacity helpers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using JustTweets.Domain;
using JustTweets.Domain.FeedProvider;
using System.Windows;

namespace JustTweets.ViewModel
{
    public class MainWindowColumnController
    {
        Grid _grid;
        List<TweetsColumn> _columns;
        TwitterFrontier _twitter;

        public IEnumerable<TweetsColumn> Columns
        {
            get { return _columns; }
        }

        public MainWindowColumnController(TwitterFrontier twitter)
        {
            _grid = null;
            _twitter = twitter;
            _columns = new List<TweetsColumn>();
        }

        public void Register(Grid grid)
        {
            _grid = grid;
            // The factory is reset against the new grid before any column is created on it.
            TweetsColumnFactory.Reset(grid);
        }

        public void RemoveFeed(int columnToRemove)
        {
            // The same index is used for _columns and the grid, so list position i must match grid
            // column i. An out-of-range index throws here, before the UI is touched.
            _columns.RemoveAt(columnToRemove);
            RemoveFeedFromUI(columnToRemove);
        }

        private void RemoveFeedFromUI(int columnToRemove)
        {
            // For example, removing column 1 of 3 removes the children in column 1, deletes that
            // definition, then moves the children in column 2 to column 1.
            RemoveItems(GetItemsInColumn(columnToRemove));
            _grid.ColumnDefinitions.RemoveAt(columnToRemove);
            ShiftColumnsLeftAfter(columnToRemove);
        }

        private void ShiftColumnsLeftAfter(int column)
        {
            foreach (var item in GetItemsWhere(c => c > column))
                Grid.SetColumn(item, Grid.GetColumn(item) - 1);
        }

        private void RemoveItems(IEnumerable<UIElement> toRemove)
        {
            foreach (var item in toRemove)
                _grid.Children.Remove(item);
        }

        private IEnumerable<UIElement> GetItemsInColumn(int column)
        {
            return GetItemsWhere(c => c == column);
        }

        private IEnumerable<UIElement> GetItemsWhere(Func<int, bool> istrue)
        {
            // ToArray takes a snapshot of the matches, so callers can remove children or change
            // their Grid.Column while looping without changing the sequence they iterate.
            return _grid.Children.Cast<UIElement>()
                .Where(e => istrue(Grid.GetColumn(e))).ToArray();
        }

        public bool AddTweetsUser(string name)
        {
            return AddTweetsWhenValidId(t => t.User, name);
        }

        public bool AddTweetsSearch(string search)
        {
            return AddTweetsWhenValidId(t => t.Search, search);
        }

        public bool AddTweetsList(string list)
        {
            return AddTweetsWhenValidId(t => t.List, list);
        }

        private bool AddTweetsWhenValidId(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            // Validation runs before any fetch, so an invalid id triggers no download and leaves
            // _columns unchanged.
            var valid = IsValidIdentifier(feedType,id);
            // An invalid id shows a dialog and adds no column.
            if(valid)
                AddTweets(feedType, id);
            else
                NotifyInvalidIdentifier(feedType, id);
            return valid;
        }

        bool IsValidIdentifier(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            return _twitter.IsValidIdentifier(feedType, id);
        }

        void NotifyInvalidIdentifier(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            _twitter.NotifyInvalidIdentifier(feedType, id);
        }

        private void AddTweets(Func<TwitterFeedProviderProvider, TwitterFeedProvider> feedType, string id)
        {
            var tweets = _twitter.GetTweetsFrom(feedType, id);
            var tweetColumn = GetColumnWithTweetsLoading(id, tweets);
            StoreColumn(tweetColumn);
        }

        TweetsColumn GetColumnWithTweetsLoading(string columnHeader, TwitterFeed feed)
        {
            var column = CreateNewTweetsColumn(columnHeader, feed);
            // The column is returned and stored right away. The callback given to WhenAvailable
            // fills it later, turning each tweet into a TweetVM.
            feed.WhenAvailable(ts => column.AddTweets(ts.Select(t => TweetVM.From(t))));
            return column;
        }

        TweetsColumn CreateNewTweetsColumn(string columnHeader, TwitterFeed feed)
        {
            return TweetsColumnFactory.NewTweetColumn(columnHeader, feed.Url, feed.FeedType, _grid);
        }

        void StoreColumn(TweetsColumn tweetColumn)
        {
            _columns.Add(tweetColumn);
            // The feed list is persisted after each successful add.
            App.Services.Feeds.Persist();
        }
    }

    public static class FadingHelper
    {
        /// <summary>
        /// Disables the element now and returns an action that re-enables it, suited to passing as
        /// a completion callback.
        /// </summary>
        public static Action DisableUntilEnableCall(UIElement ue)
        {
            ue.IsEnabled = false;
            return () => ue.IsEnabled = true;
        }

        public static void SetVisible(UIElement ue, bool visible)
        {
            ue.Visibility = visible ? Visibility.Visible : Visibility.Collapsed;
        }

        public static void FadeVisible(UIElement ue, bool visible, Action done)
        {
            FadeVisibleWithControl(ue, visible, done);
        }

        static Storyboard FadeVisibleWithControl(UIElement ue, bool visible, Action done)
        {
            if (visible)
                return FadeIn(ue, done);
            else
                return FadeOut(ue, done);
        }

        static Storyboard FadeIn(UIElement ue, Action done)
        {
            // The element is made visible before fading from 0 to 1 so the fade-in can be seen. A
            // fade-out collapses it only after opacity reaches 0.
            ue.Visibility = System.Windows.Visibility.Visible;
            return AnimateOpacity(ue, 0, 1, () => done());
        }

        static Storyboard FadeOut(UIElement ue, Action done)
        {
            return AnimateOpacity(ue, 1, 0, () =>
            {
                ue.Visibility = System.Windows.Visibility.Collapsed;
                done();
            });
        }

        static Storyboard AnimateOpacity(DependencyObject obj, double from, double to, Action done)
        {
            var sb = new Storyboard();
            Storyboard.SetTarget(sb, obj);
            Storyboard.SetTargetProperty(sb, new PropertyPath("(UIElement.Opacity)"));
            // Both directions last 200 ms. Because the animation has an explicit starting value,
            // opacity first jumps to 0 or 1 regardless of its current value.
            sb.Children.Add(new DoubleAnimation(from, to, TimeSpan.FromMilliseconds(200)));
            // The caller's done action runs only when the storyboard completes, after any
            // visibility change made in the callback.
            sb.Completed += (s, e) => done();
            sb.Begin();
            return sb;
        }

    }
}
