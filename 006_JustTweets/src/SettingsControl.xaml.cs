/*
 * Code-behind for the settings panel. Pressing Return in a text box sends its text to the settings
 * view model as a new identifier and clears the box. A list box loses its selection when focus
 * leaves it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
namespace JustTweets
{
	/// <summary>
	/// Interaction logic for SettingsControl.xaml
	/// </summary>
	public partial class SettingsControl : UserControl
	{
		public SettingsControl()
		{
			InitializeComponent();
			// Binding is skipped when App.Services is null.
			if (App.Services != null)
				this.DataContext = App.Services.SettingsViewModel;
		}

		void TextBox_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.Key == Key.Return)
				HandleTextInput(sender as TextBox);
		}
		private void HandleTextInput(TextBox textBox)
		{
			AddWithIdentifier(textBox.Text);

			textBox.Text = string.Empty;
		}
		private void AddWithIdentifier(string currentText)
		{
			App.Services.SettingsViewModel.CurrentIdentifier = currentText;
			App.Services.SettingsViewModel.AddWithEnteredInfo();
		}
		void ListBox_LostFocus(object sender, RoutedEventArgs e)
		{
			(sender as ListBox).SelectedIndex = -1;
		}





	}
}
