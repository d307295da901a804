/*
 * Shows an about window whose label reports the executing assembly's version, and closes it on a
 * button click.
 */
using System.Windows;

namespace Notepad_7 {
    /// <summary>
    /// Logika interakcji dla klasy InfoWin.xaml
    /// </summary>
    public partial class InfoWin : Window {
        public InfoWin() {
            InitializeComponent();
            // Runs after InitializeComponent, because VersionLabel exists only once the XAML is
            // loaded.
            this.VersionLabel.Content = "Version " + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        private void button1_Click(object sender, RoutedEventArgs e) {
            Close();
        }
    }
}
