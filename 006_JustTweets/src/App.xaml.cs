using System.Windows;
using JustTweets.Service;

namespace JustTweets {
	/// <summary>
	/// Interaction logic for App.xaml
	/// </summary>
	public partial class App : Application {
		public static ServiceLocator Services { get; private set; }

		public App() {
			// Services is set before the StartupUri window is created, so windows can use it while
			// they are constructed.
			Services = new ServiceLocator();
			Services.Start();
		}
	}
}
