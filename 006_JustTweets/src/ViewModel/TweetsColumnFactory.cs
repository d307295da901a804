/*
 * Builds the WPF view of one tweet column inside a shared Grid and returns the TweetsColumn model
 * that the view is bound to. Reset empties the grid so the columns can be rebuilt from the start,
 * and each later NewTweetColumn call then appends one more grid column to the right.
 */
using System.Windows;
using System.Windows.Controls;

namespace JustTweets.ViewModel
{
    /// <summary>
    /// Builds each column in a grid column of its own, the columns in the order they are added.
    /// </summary>
    public static class TweetsColumnFactory
    {
        public static void Reset(Grid grid)
        {
            // Children and column definitions are both cleared, so the next NewTweetColumn gets
            // index 0 again.
            grid.Children.Clear();
            grid.ColumnDefinitions.Clear();
        }

        public static TweetsColumn NewTweetColumn(string header, string url, int feedType, Grid grid)
        {
            var column = new TweetsColumn(header, url, feedType);

            // Binding to column.Tweets makes tweets added later through AddTweets appear in the
            // list without further code here. FindResource throws if TweetTemplate cannot be found
            // from the grid.
            var tweets = new ListBox
            {
                ItemsSource = column.Tweets,
                ItemTemplate = (DataTemplate)grid.FindResource("TweetTemplate"),
                ToolTip = "Double-click a tweet to open it"
            };
            ScrollViewer.SetHorizontalScrollBarVisibility(tweets, ScrollBarVisibility.Disabled);
            tweets.MouseDoubleClick += (s, e) =>
            {
                // The cast and null check skip a double-click while no tweet is selected.
                var tweet = tweets.SelectedItem as TweetVM;
                if (tweet != null)
                    tweet.OpenInBrowser();
            };

            var panel = new DockPanel { Margin = new Thickness(4) };
            var title = new TextBlock { Text = header, FontWeight = FontWeights.Bold, Margin = new Thickness(2) };
            DockPanel.SetDock(title, Dock.Top);
            panel.Children.Add(title);
            panel.Children.Add(tweets);

            grid.ColumnDefinitions.Add(new ColumnDefinition());
            // After the Add, Count - 1 is the new column's index, e.g. the third call puts its
            // panel in column 2. A plain ColumnDefinition takes star width, so all columns share
            // the grid width equally.
            Grid.SetColumn(panel, grid.ColumnDefinitions.Count - 1);
            grid.Children.Add(panel);
            return column;
        }
    }
}
