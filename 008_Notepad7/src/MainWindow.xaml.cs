/*
 * The main window only builds its designer content and opens InfoWin as an owned modal dialog.
 */
using System.Windows;

namespace Notepad_7 {
    public partial class MainWindow : Window {
        public MainWindow() {
            InitializeComponent();
        }

        private void Info_Click(object sender, RoutedEventArgs e) {
            new InfoWin { Owner = this }.ShowDialog();
        }
    }
}
