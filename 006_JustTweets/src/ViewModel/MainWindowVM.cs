using System;
using System.Linq;
using System.Windows;
using System.Windows.Threading;

namespace JustTweets.ViewModel
{
    /// <summary>
    /// Switches between the columns and the settings, shows and hides the info, and keeps the
    /// taskbar's jump list of the columns.
    /// </summary>
    public class MainWindowVM
    {
        UIElement _columns;
        UIElement _settings;
        UIElement _info;

        public void RegisterSwitchableViewParts(UIElement columns, UIElement settings)
        {
            _columns = columns;
            _settings = settings;
            FadingHelper.SetVisible(_columns, true);
            FadingHelper.SetVisible(_settings, false);
        }

        public void SwitchViewParts(Action done)
        {
            var settingsShown = _settings.Visibility == Visibility.Visible;
            var hide = settingsShown ? _settings : _columns;
            var show = settingsShown ? _columns : _settings;
            FadingHelper.FadeVisible(hide, false, () => FadingHelper.FadeVisible(show, true, done));
        }

        public void RegisterToggleableViewPart(UIElement info)
        {
            _info = info;
            FadingHelper.SetVisible(_info, false);
        }

        public void ToggleViewPart(Action done)
        {
            FadingHelper.FadeVisible(_info, _info.Visibility != Visibility.Visible, done);
        }

        /// <summary>
        /// The jump list follows every change of the columns, once that change is through.
        /// </summary>
        public void RememberToUpdateTaskbar()
        {
            App.Services.SettingsViewModel.ColumnEntries.CollectionChanged += (s, e) =>
                Dispatcher.CurrentDispatcher.BeginInvoke(new Action(UpdateTaskbar), DispatcherPriority.Background);
        }

        private void UpdateTaskbar()
        {
            App.Services.Taskbar.SetJumplistValues("Twitter", "http://twitter.com/",
                App.Services.ColumnController.Columns.Select(c => Tuple.Create(c.Header, c.Url)));
        }
    }
}
