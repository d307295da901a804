// Stand-in for the Windows API Code Pack's WPF parts, which no registry here serves. Window
// composition is the host: GlassWindow is a plain window without glass. ExplorerBrowser lists the
// items of the current folder (see Shell.cs); a double-click opens a folder, or reports why it
// can't.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Microsoft.WindowsAPICodePack.Shell;

namespace Microsoft.WindowsAPICodePack.Shell
{
    public class AeroGlassCompositionChangedEventArgs : EventArgs
    {
        public bool GlassAvailable { get; private set; }
    }

    public class GlassWindow : Window
    {
        public event EventHandler<AeroGlassCompositionChangedEventArgs> AeroGlassCompositionChanged;

        /// <summary>
        /// This is always false, the two methods below do nothing, and AeroGlassCompositionChanged
        /// is never raised. The Code Pack instead reports whether desktop composition is on and
        /// extends glass into the window when it is.
        /// </summary>
        public bool AeroGlassCompositionEnabled
        {
            get { return false; }
        }

        public void SetAeroGlassTransparency()
        {
        }

        public void ResetAeroGlass()
        {
        }
    }
}

namespace Microsoft.WindowsAPICodePack.Controls
{
    public enum NavigationLogDirection
    {
        Forward,
        Backward
    }

    public class NavigationCompleteEventArgs : EventArgs
    {
        internal NavigationCompleteEventArgs(ShellObject newLocation)
        {
            NewLocation = newLocation;
        }

        public ShellObject NewLocation { get; private set; }
    }
}

namespace Microsoft.WindowsAPICodePack.Controls.WindowsPresentationFoundation
{
    public class ExplorerBrowser : UserControl
    {
        private readonly ListBox items = new ListBox { DisplayMemberPath = "Properties.System.ItemNameDisplay.Value" };
        private readonly List<ShellObject> navigationLog = new List<ShellObject>();
        private int logIndex = -1;

        public ExplorerBrowser()
        {
            items.MouseDoubleClick += (s, e) =>
            {
                var folder = items.SelectedItem as ShellContainer;
                if (folder == null)
                    return;
                try
                {
                    Navigate(folder);
                }
                catch (Exception ex)
                {
                    // A folder that can't be listed is reported; the view stays where it was.
                    MessageBox.Show(ex.Message, folder.ParsingName, MessageBoxButton.OK, MessageBoxImage.Error);
                }
            };
            Content = items;
        }

        public event EventHandler<NavigationCompleteEventArgs> NavigationComplete;
        public event EventHandler ViewEnumerationComplete;

        public ExplorerBrowser ExplorerBrowserControl
        {
            get { return this; }
        }

        public bool ContainsFocus
        {
            get { return IsKeyboardFocusWithin; }
        }

        public void Navigate(ShellObject shellObject)
        {
            Show(shellObject);
            navigationLog.RemoveRange(logIndex + 1, navigationLog.Count - logIndex - 1);
            navigationLog.Add(shellObject);
            logIndex++;
        }

        public bool NavigateLogLocation(NavigationLogDirection direction)
        {
            var index = logIndex + (direction == NavigationLogDirection.Backward ? -1 : 1);
            if (index < 0 || index >= navigationLog.Count)
                return false;
            Show(navigationLog[index]);
            logIndex = index;
            return true;
        }

        private void Show(ShellObject location)
        {
            items.ItemsSource = ((ShellContainer)location).ToList();
            if (NavigationComplete != null)
                NavigationComplete(this, new NavigationCompleteEventArgs(location));
            if (ViewEnumerationComplete != null)
                ViewEnumerationComplete(this, EventArgs.Empty);
        }
    }
}
