/*
 * A WPF window shows a map page in a WebBrowser and lets spoken commands control it. The
 * constructor builds a SpeechRecognitionEngine from a grammar file next to the executable and
 * hooks its events. On load, the window turns on glass, loads map.htm, adds a jump-list task and,
 * when started with that task's argument, begins route planning. Recognized phrases become script
 * calls on the page or window-state changes. The _startRec flag, set once the page has navigated,
 * decides whether the speech button starts or stops recognition. Route planning pauses
 * recognition, collects the start and stop positions, asks the page for a route, then restarts
 * recognition through the button handler.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Speech.Recognition;
using System.Diagnostics;
using System.Security.Policy;
using System.Windows.Media.Effects;
using System.Windows.Media.Animation;
using System.Windows.Automation.Peers;
using System.Windows.Automation.Provider;
using Microsoft.WindowsAPICodePack.Shell;
using Microsoft.WindowsAPICodePack.Taskbar;
using Microsoft.WindowsAPICodePack.Shell.PropertySystem;
using Microsoft.WindowsAPICodePack.Dialogs;
using System.Reflection;
using pridevel.Projects.Maps.Win7_Speech.Code;

namespace pridevel.Projects.Maps.Win7_Speech
{
    /// <summary>
    /// Speech recognized demo
    /// </summary>
    public partial class MainWindow
    {
        #region Private

        /// <summary>
        /// Created in the constructor; if setup there throws, the error only appears in a message
        /// box and the window still opens.
        /// </summary>
        private SpeechRecognitionEngine recognizer;
        /// <summary>
        /// Folder of the running executable; grammar.xml and map.htm are read from here rather than
        /// from the current working directory.
        /// </summary>
        private String _startup_path = Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);

        /// <summary>
        /// Null until the first call to RoutePlanning, which replaces it on every call.
        /// </summary>
        private MapRoutePlanning _routePlanning;

        #endregion

        public MainWindow()
        {
            InitializeComponent();

            try
            {
                webBrowser.Navigated += new System.Windows.Navigation.NavigatedEventHandler(webBrowser_Navigated);
                Loaded += new RoutedEventHandler(MainWindow_Loaded);

                recognizer = new SpeechRecognitionEngine();
                // Rule "navi" of grammar.xml; the case labels in recognizer_SpeechRecognized must
                // match the text this grammar returns exactly, because a string switch is
                // case-sensitive.
                Grammar myGrammar = new Grammar(_startup_path + @"\grammar.xml", @"navi");
                // Removing any loaded grammars first leaves this one as the only active grammar.
                recognizer.UnloadAllGrammars();
                recognizer.LoadGrammar(myGrammar);

                //recognized event
                recognizer.SpeechRecognized +=
                        new EventHandler<SpeechRecognizedEventArgs>(recognizer_SpeechRecognized);
                // Recognition is not started here; it starts only from _speech_status_Click.
                // Detection and hypothesis events just update the status text.
                recognizer.SpeechDetected += new EventHandler<SpeechDetectedEventArgs>(recognizer_SpeechDetected);
                recognizer.SpeechHypothesized += new EventHandler<SpeechHypothesizedEventArgs>(recognizer_SpeechHypothesized);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        private void recognizer_SpeechHypothesized(object sender, SpeechHypothesizedEventArgs e)
        {
            status.Text = "Speech hypothesized...";
        }

        private void recognizer_SpeechDetected(object sender, SpeechDetectedEventArgs e)
        {
            status.Text = "Speech detected...";
        }

        /// <summary>
        /// True means the next speech-button click starts recognition, false means it stops it.
        /// </summary>
        private bool _startRec = false;
        /// <summary>
        /// Set when the page first navigates and never cleared.
        /// </summary>
        private bool _isNavigated = false;


        /// <summary>
        /// Fires once the map page from NavigateToStream has loaded; from then on the button may
        /// start recognition, because every recognized command calls scripts in that page.
        /// </summary>
        private void webBrowser_Navigated(Object sender, System.Windows.Navigation.NavigationEventArgs e)
        {
            _startRec = true;
            _isNavigated = true;
        }


        private void MainWindow_Loaded(Object sender, RoutedEventArgs routedEventArgs)
        {

            // The one-argument overload also makes a left mouse press anywhere on the window drag
            // it.
            Microsoft.Wpf.Samples.BaseLibrary.GlassEffectHelper.EnableGlassEffect(this);
            // The file is read into memory and shown from a stream, so the path is resolved
            // against the executable folder.
            webBrowser.NavigateToStream(new MemoryStream(File.ReadAllBytes(_startup_path + @"\map.htm")));

            #region JumpList
            JumpList jpRoutePlanning = JumpList.CreateJumpList();
            // Clearing first keeps a single task when the list is rebuilt on every load.
            jpRoutePlanning.ClearAllUserTasks();

            JumpListLink tsk = new JumpListLink(Assembly.GetEntryAssembly().Location, "Routeplanning");
            tsk.IconReference = new IconReference(Assembly.GetEntryAssembly().Location, 0);
            // This argument re-launches the executable, and the loop below recognizes it.
            tsk.Arguments = "t_proute";
            jpRoutePlanning.AddUserTasks(tsk);
            jpRoutePlanning.Refresh();
            #endregion

            #region cmd handling
            // The first element is the executable path, which falls into the default case.
            foreach (String arg in Environment.GetCommandLineArgs())
            {
                switch (arg)
                {
                    case "t_proute":
                        //start routeplanning
                        RoutePlanning();
                        break;
                    default:
                        break;
                }
            }
            #endregion
        }

        #region planning methods
        private void RoutePlanning()
        {
            try
            {
                //speech recognization stop
                this.recognizer.RecognizeAsyncCancel();

                // A new planner is made on every call; the previous one is disposed first, so its
                // engines stop listening.
                if (this._routePlanning != null) this._routePlanning.Dispose();
                this._routePlanning = new MapRoutePlanning();

                //routeplanning start
                this._routePlanning.StartPositionRecognized += (sen, args) =>
                {
                    this.status.Text = "Start position recognized: " + args.CurrentPosition;
                    this._routePlanning.Planning_StopPosition();
                };

                this._routePlanning.StopPositionRecognized += (sen, args) =>
                {
                    this.status.Text = "Stop position recognized: " + args.CurrentPosition;
                };
                this._routePlanning.NavigationCanStart += (sen, args) =>
                {                    
                    this.status.Text = "Start position: " + args.StartPosition + "; Stop position: " + args.StopPosition;
                    // The parameters must reach the page before CalcRoute runs, since the route is
                    // calculated from them.
                    webBrowser.InvokeScript("setRouteParameter", args.StartPosition, args.StopPosition);
                    webBrowser.InvokeScript("CalcRoute");

                    //speech recognization start, through the button, which also sets the input
                    // (not yet set when started from the jump-list task) and shows the state
                    this._startRec = true;
                    // With the flag forced to true, the click handler always takes its start
                    // branch; it receives this window and a null event argument.
                    _speech_status_Click(this, null);
                };

                // Called only after all three handlers are attached, so no planner event can fire
                // without a handler.
                this._routePlanning.Planning_StartPosition();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }
        #endregion

        #region Speech to command handling
        void recognizer_SpeechRecognized(object sender, SpeechRecognizedEventArgs e)
        {
            Debug.WriteLine(e.Result.Text);
            // Clears the detected/hypothesized text once a phrase is recognized.
            status.Text = "";
            Int32 _zoom;
            #region Speech recognition
            switch (e.Result.Text)
            {
                case "Zoom In":
                    // Reads the page's zoom and sets it two steps away; for example 10 becomes 12
                    // here and 8 on "Zoom Out". No range check is done here.
                    _zoom = Convert.ToInt32(webBrowser.InvokeScript("GetZoom"));
                    webBrowser.InvokeScript("SetZoom", _zoom + 2);
                    break;
                case "Zoom Out":
                    _zoom = Convert.ToInt32(webBrowser.InvokeScript("GetZoom"));
                    webBrowser.InvokeScript("SetZoom", _zoom - 2);
                    break;
                case "Left":
                    // The field is passed by ref; the Navigation helpers read the centre and zoom
                    // from the page and move the map one step.
                    Navigation.NavLeft(ref this.webBrowser);
                    break;
                case "Right":
                    Navigation.NavRight(ref this.webBrowser);
                    break;
                case "Down":
                    Navigation.NavDown(ref this.webBrowser);
                    break;
                case "Up":
                    Navigation.NavUp(ref this.webBrowser);
                    break;
                case "Road":
                    // Each view name sends a fixed number to the page's MapView script; the page
                    // decides what the number selects.
                    webBrowser.InvokeScript("MapView", 2);
                    break;
                case "Birdseye":
                    webBrowser.InvokeScript("MapView", 1);
                    break;
                case "Auto":
                    webBrowser.InvokeScript("MapView", 3);
                    break;
                case "Aerial":
                    webBrowser.InvokeScript("MapView", 0);
                    break;
                #region Window handling
                case "Routeplanning":
                    RoutePlanning();
                    break;
                case "Minimize":
                    Application.Current.MainWindow.WindowState = WindowState.Minimized;
                    break;
                case "Normal":
                    Application.Current.MainWindow.WindowState = WindowState.Normal;
                    break;
                case "Maximize":
                    Application.Current.MainWindow.WindowState = WindowState.Maximized;
                    break;
                #endregion
            }
            // Checked separately from the switch, so any result containing "Info" toggles the
            // expand button. Toggling through its automation peer flips IsChecked as a click
            // would, which runs expand_Checked or expand_Unchecked.
            if (e.Result.Text.Contains("Info"))
            {
                ToggleButtonAutomationPeer peer = new ToggleButtonAutomationPeer(expand);
                IToggleProvider toggleProvider = peer.GetPattern(PatternInterface.Toggle) as IToggleProvider;
                toggleProvider.Toggle();
            }
            #endregion

        }
        #endregion

        #region Button handling
        /// <summary>
        /// Starts and stops the speech recognization
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _speech_status_Click(object sender, RoutedEventArgs e)
        {
            if (_startRec)
            {
                // The input is set on every start, so the engine listens to the default device
                // even when recognition is started for the first time from route planning.
                this.recognizer.SetInputToDefaultAudioDevice();
                // Multiple mode keeps recognizing phrase after phrase until RecognizeAsyncStop is
                // called.
                this.recognizer.RecognizeAsync(RecognizeMode.Multiple);
                this._speech_status.Content = "Stop recognization";
                this._startRec = false;
                status.Text = "Recognization started...";
            }
            else {
                // RecognizeAsyncStop lets the current phrase finish before recognition ends; it
                // also disposes any existing route planner.
                this.recognizer.RecognizeAsyncStop();
                if(_routePlanning != null) _routePlanning.Dispose();
                this._speech_status.Content = "Start recognization";
                // Before the page has loaded the flag stays false, so the next click cannot start.
                this._startRec = _isNavigated;
                status.Text = "Recognization stopped...";
            }
        }

        private void mini_Click(object sender, RoutedEventArgs e)
        {
            Application.Current.MainWindow.WindowState = WindowState.Minimized;
        }

        private void maxi_Click(object sender, RoutedEventArgs e)
        {
            // Any state other than Normal, including Minimized, goes back to Normal.
            if (Application.Current.MainWindow.WindowState == WindowState.Normal)
            {
                Application.Current.MainWindow.WindowState = WindowState.Maximized;
            }
            else
            {
                Application.Current.MainWindow.WindowState = WindowState.Normal;
            }
        }

        private void close_Click(object sender, RoutedEventArgs e)
        {
            Application.Current.MainWindow.Close();
        }
        #endregion

        private void expand_Checked(object sender, RoutedEventArgs e)
        {
            // The browser is aligned left and column 1 given a minimum width before the expand
            // animation starts.
            webBrowser.HorizontalAlignment = HorizontalAlignment.Left;
            col_1.MinWidth = 340;
            Storyboard _storyboard = this.FindResource("expand_window") as Storyboard;
            _storyboard.Begin();
        }

        private void expand_Unchecked(object sender, RoutedEventArgs e)
        {
            Storyboard _storyboard = this.FindResource("collapse_window") as Storyboard;
            // The handler is removed before it is added, so it runs once per collapse.
            _storyboard.Completed -= _animation_Completed;
            _storyboard.Completed += new EventHandler(_animation_Completed);
            _storyboard.Begin();
        }

        /// <summary>
        /// Undoes expand_Checked after the collapse animation: Width NaN means Auto, so together
        /// with Stretch the browser fills the space again.
        /// </summary>
        private void _animation_Completed(Object sender, EventArgs e)
        {
            webBrowser.Width = double.NaN;
            col_1.MinWidth = 0;
            webBrowser.HorizontalAlignment = HorizontalAlignment.Stretch;
        }
    }
}
