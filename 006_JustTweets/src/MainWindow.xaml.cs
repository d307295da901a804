/*
 * Code-behind for the main window, which connects the shared services to the view once it has
 * loaded. Loaded starts the taskbar service, applies glass or a white background, registers the
 * view parts, and restores saved feeds, falling back to a default feed. The mouse handlers forward
 * clicks to the view model or switch between glass and a plain background.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;


namespace JustTweets
{
	/// <summary>
	/// Interaction logic for MainWindow.xaml
	/// </summary>
	public partial class MainWindow 
	{

		ViewModel.MainWindowColumnController _controller;
		ViewModel.MainWindowVM _viewModel;
		public MainWindow()
		{

			_controller = App.Services.ColumnController;
			// DataContext is set before InitializeComponent, so XAML bindings resolve against the
			// view model as the elements are created.
			this.DataContext = _viewModel = App.Services.MainWindowViewModel;

			InitializeComponent();

		}
		void MainWindow_Loaded(object sender, RoutedEventArgs e)
		{
			// Runs first because the taskbar service needs its window and TaskbarManager before
			// any progress notification.
			App.Services.Taskbar.Start(this);
			SetupAeroGlass();
			SetupViewModel();
			
			
			
		}
		#region AeroGlass
		private void SetupAeroGlass()
		{
			AeroGlassCompositionChanged += MainWindow_AeroGlassCompositionChanged;
			
			SetBackground(AeroGlassCompositionEnabled);
		}

		private void SetBackground(bool glassy)
		{
			SetNoGlassText(glassy);
			if (glassy)
				SetGlassyBackground();
			else
				SetWhiteBackground();
		}
		private void SetGlassyBackground()
		{
			SetAeroGlassTransparency();
			ResetAeroGlass();
		}
		private void SetWhiteBackground()
		{
			Background = System.Windows.Media.Brushes.White;
		}

		
		private void MainWindow_AeroGlassCompositionChanged(object sender, Microsoft.WindowsAPICodePack.Shell.AeroGlassCompositionChangedEventArgs e)
		{
			SetBackground(e.GlassAvailable);
		}
		#endregion

		#region ViewModel
		private void SetupViewModel()
		{
			_controller.Register(g_Container);
			
			
			
			_viewModel.RegisterSwitchableViewParts(g_Container, theSettings);

			_viewModel.RegisterToggleableViewPart(theInfo);
			
			_viewModel.RememberToUpdateTaskbar();
			
			LoadColumns();
			
		}

		private void LoadColumns()
		{
			App.Services.Feeds.AddSavedFeeds(); 

			// If no columns exist after the saved feeds are restored, a default feed is added and
			// the toggleable part registered above (theInfo) is toggled with an empty callback.
			if (!App.Services.ColumnController.Columns.Any())
			{
				App.Services.Feeds.AddDefault();

				_viewModel.ToggleViewPart(()=>{});
			}
		}
		#endregion

		private void TextBlock_MouseEnter(object sender, MouseEventArgs e)
		{
			ViewModel.HoverHelper.MouseOver(sender as TextBlock);
		}

		private void TextBlock_MouseLeave(object sender, MouseEventArgs e)
		{
			ViewModel.HoverHelper.MouseNotOver(sender as TextBlock);
		}

		private void Settings_MouseDown(object sender, MouseButtonEventArgs e)
		{
			_viewModel.SwitchViewParts(ViewModel.FadingHelper.DisableUntilEnableCall(sender as TextBlock));
		}

		private void Help_MouseDown(object sender, MouseButtonEventArgs e)
		{

			_viewModel.ToggleViewPart(ViewModel.FadingHelper.DisableUntilEnableCall(sender as TextBlock));
		}
		

		private void NoGlass_MouseDown(object sender, MouseButtonEventArgs e)
		{

			// The label doubles as state: "NO GLASS" shows while glass is on, so clicking it
			// forces white, and clicking "GLASS" restores glass only if composition is enabled.
			if (tb_noGlass.Text == "NO GLASS")
				SetBackground(false);
			else
				SetBackground(AeroGlassCompositionEnabled);

		}
		private void SetNoGlassText(bool glassy)
		{
			tb_noGlass.Text = glassy ? "NO GLASS" : "GLASS";
		}



		private void DragWindow(object sender, MouseButtonEventArgs e)
		{
			// DragMove throws InvalidOperationException unless the left mouse button is down; the
			// exception is ignored, so a stray click does nothing.
			try
			{
				this.DragMove();
			}
			catch (System.Exception)
			{
			}
		}
	}
}
