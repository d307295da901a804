/*
 * Holds the application's shared services and view models, which are all created by Start; every
 * property stays null until Start runs. Construction order matters where a constructor takes an
 * earlier object: the column controller gets Twitter, the settings view model gets Feeds and the
 * timer view model gets Timer.
 */
using JustTweets.Domain;
using JustTweets.Service;
using JustTweets.ViewModel;

namespace JustTweets.Service
{
    public class ServiceLocator
    {
        public MainWindowVM MainWindowViewModel { get; private set; }
        public MainWindowColumnController ColumnController { get; private set; }
        public TweetColumnsVM SettingsViewModel {get; private set;}
        public TimerVM TimerViewModel { get; private set; }

        public TwitterFrontier Twitter { get; private set; }
        public FeedManager Feeds { get; private set; }
        public FeedTimer Timer { get; private set; }
        public FeedUpdater Refresh { get; private set; }
        public TaskbarService Taskbar { get; private set; }

        public void Start()
        {
            Taskbar = new TaskbarService();
            Twitter = new TwitterFrontier(new DownloadClient());
            Feeds = new FeedManager();
            // The timer starts ticking here, but its first tick comes through the dispatcher after
            // at least a minute. Refresh, which the tick calls through App.Services, is therefore
            // assigned on the next line before it is needed.
            Timer = new FeedTimer();
            Refresh = new FeedUpdater();
            MainWindowViewModel = new MainWindowVM();
            ColumnController = new MainWindowColumnController(Twitter);
            SettingsViewModel = new TweetColumnsVM(Feeds);
            TimerViewModel = new TimerVM(Timer);
        }
    }
}
