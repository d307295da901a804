/*
 * Code-behind for the info panel. It binds to the timer view model, opens clicked link text, and
 * fades the column and interval descriptions out while the mouse is over the grid and back in when
 * it leaves.
 */
using System.Diagnostics;
using System.Windows.Controls;
using System.Windows.Input;
using JustTweets.ViewModel;

namespace JustTweets {
	/// <summary>
	/// Interaction logic for InfoControl.xaml
	/// </summary>
	public partial class InfoControl : UserControl {
		
		public InfoControl() {
			InitializeComponent();

			// App.Services is null when App's constructor has not run, and the DataContext is then
			// left unset.
			if (App.Services != null)
				DataContext = App.Services.TimerViewModel;
		}
		private void LinkClick(object sender, MouseButtonEventArgs e) {
			var tb = sender as TextBlock;
			// The TextBlock's text is passed to Process.Start unchanged.
			Process.Start(tb.Text);
		}

		private void Grid_MouseEnter(object sender, MouseEventArgs e) {
			ShowDescriptions(false);
		}

		private void Grid_MouseLeave(object sender, MouseEventArgs e) {
			ShowDescriptions(true);
		}

		private void ShowDescriptions(bool show) {
			FadingHelper.SetVisible(desc_columns, show);
			FadingHelper.SetVisible(img_columns, show);
			FadingHelper.SetVisible(desc_interval, show);
			FadingHelper.SetVisible(img_interval, show);
		}
	}
}
