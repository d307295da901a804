using System;
using System.Linq;
using System.Speech.Recognition;
using System.Speech.Synthesis;
using System.IO;
using System.Diagnostics;
using System.Windows;

namespace pridevel.Projects.Maps.Win7_Speech.Code
{
    /// <summary>
    /// Contains all behavior of the MapRoutePlanning. It allows you creating 
    /// a travel-route via speech-commands.
    /// </summary>
    public class MapRoutePlanning
    {
        #region Events

        /// <summary>
        /// Occurs when [start position recognized].
        /// </summary>
        public event StartPositionHandler StartPositionRecognized;
        /// <summary>
        /// The StartPositionHandler is a delegate.
        /// A delegate is a function that encapsulates the different functions 
        /// that are implemented by the class.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="pridevel.Projects.Maps.Win7_Speech.Code.MapRoutePositionEventArgs"/> instance containing the event data.</param>
        public delegate void StartPositionHandler(object sender, MapRoutePositionEventArgs args);

        /// <summary>
        /// Occurs when [stop position recognized].
        /// </summary>
        public event StopPositionHandler StopPositionRecognized;
        /// <summary>
        /// The StopPositionHandler is a delegate.
        /// A delegate is a function that encapsulates the different functions 
        /// that are implemented by the class.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="pridevel.Projects.Maps.Win7_Speech.Code.MapRoutePositionEventArgs"/> instance containing the event data.</param>
        public delegate void StopPositionHandler(object sender, MapRoutePositionEventArgs args);

        /// <summary>
        /// Occurs when [navigation can start].
        /// </summary>
        public event NavigationCanStartHandler NavigationCanStart;
        /// <summary>
        /// The NavigationCanStartHandler is a delegate.
        /// A delegate is a function that encapsulates the different functions 
        /// that are implemented by the class.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="pridevel.Projects.Maps.Win7_Speech.Code.MapRoutePositionEventArgs"/> instance containing the event data.</param>
        public delegate void NavigationCanStartHandler(object sender, MapRoutePositionEventArgs args);

        #endregion Events

        #region Fields

        // _startup_path stores the path where *.exe file is located and 
        // which is used to access the grammar.xml file in that path.
        private string _startup_path = Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);

        // _startPosition and _stopPosition you store the strings recognized 
        // from System.Speech.
        private string _startPosition = string.Empty;
        /// <summary>
        /// This stays empty until a destination is recognised.
        /// </summary>
        private string _stopPosition = string.Empty;
        
        // _choices is used by the repeater engine to decide what to do next. 
        // Whether the position of your choice is correct or not. 
        // If 'yes' you say 'yes' the correct position is correct and will be 
        // processed. If 'no' you say 'no' it is not the correct position and 
        // you try speaking some more time until it is correct.
        private Choices _choices = new Choices(new string[] { "yes", "no", "cancel" });

        /// <summary>
        /// You use two engines and two grammar files. One to get the 
        /// position information from XML-file. And one to repeat all position
        /// information you speak. You have to make sure System. Grammar is 
        /// correct.
        /// </summary>
        private System.Speech.Recognition.SpeechRecognitionEngine _recogPosition;
        /// <summary>
        /// The repeater listens only for answers to the confirmation questions.
        /// </summary>
        private SpeechRecognitionEngine _repeater;
        private SpeechSynthesizer _synthesizer;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="MapRoutePlanning"/> class.
        /// </summary>
        public MapRoutePlanning()
        {
            // If a step throws, the error is shown and construction still completes. Fields set
            // before the throw keep their objects, and later ones stay null.
            try // to catch throws and check your grammar files are valid
            {
                // create instance of a synthesizer for the repeater engine
                _synthesizer = new SpeechSynthesizer();
                _synthesizer.SetOutputToDefaultAudioDevice();
                
                // create instance of a repeater engine. This is important to repeat 
                // depending on the user answer.
                _repeater = new SpeechRecognitionEngine();
                _repeater.SetInputToDefaultAudioDevice();
                // The repeater should recognise only the words in _choices.
                _repeater.UnloadAllGrammars(); // make sure that no unneeded grammar is loaded
                _repeater.LoadGrammar(
                    new Grammar(new GrammarBuilder(_choices))); // create a grammar out of our choices
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        #endregion Constructors

        #region Destructor

        /// <summary>
        /// The finalizer releases the audio engines if Dispose was never called.
        /// </summary>
        ~MapRoutePlanning()
        {
            Dispose();
        }

        /// <summary>
        /// Each engine is checked for null, because the constructor may have stopped early and
        /// _recogPosition exists only after a planning call.
        /// </summary>
        public void Dispose()
        {
            if (_recogPosition!=null)
                _recogPosition.Dispose();
            if (_repeater!=null)
                _repeater.Dispose();
            if (_synthesizer!=null)
                _synthesizer.Dispose();
        }

        #endregion Destructor

        #region Planning Logic

        /// <summary>
        /// Each call builds a new position engine, because the recognised handler disposed the
        /// previous one. The grammar path joins the exe folder and the file name, so "C:\App"
        /// becomes "C:\App\grammar.xml".
        /// </summary>
        public void Planning_StartPosition()
        {
            // SpeakAsync returns at once, so the engine may start listening while the prompt is
            // still playing.
            _synthesizer.SpeakAsync("Tell me your Start position.");

            // create instance of SpeechRecognitionEngine
            _recogPosition = new SpeechRecognitionEngine();
            // set _recogPosition to default audio input stream
            _recogPosition.SetInputToDefaultAudioDevice();
            // make sure no unneeded grammar is loaded
            _recogPosition.UnloadAllGrammars();
            // load the grammar file
            _recogPosition.LoadGrammar(new Grammar(_startup_path + "\\grammar.xml", "city"));
            // listen for spoken positions
            _recogPosition.SpeechRecognized += new EventHandler<SpeechRecognizedEventArgs>(_recogStart_SpeechRecognized);
            // recognize speech
            _recogPosition.RecognizeAsync(RecognizeMode.Multiple);
        }

        /// <summary>
        /// This uses the same steps as the start prompt, but a different handler stores the result
        /// in _stopPosition.
        /// </summary>
        public void Planning_StopPosition()
        {
            _synthesizer.SpeakAsync("Tell me your destination.");

            // create instance of SpeechRecognitionEngine
            _recogPosition = new SpeechRecognitionEngine();
            // set _recogPosition to default audio input stream
            _recogPosition.SetInputToDefaultAudioDevice();
            // make sure no unneeded grammar is loaded
            _recogPosition.UnloadAllGrammars();
            // load the grammar file
            _recogPosition.LoadGrammar(new Grammar(_startup_path + "\\grammar.xml", "city"));
            // listen for spoken positions
            _recogPosition.SpeechRecognized += new EventHandler<SpeechRecognizedEventArgs>(_recogStop_SpeechRecognized);
            // recognize speech
            _recogPosition.RecognizeAsync(RecognizeMode.Multiple);
        }

        #endregion Planning Logic

        /// <summary>
        /// Handles the first city heard after the destination prompt. The engine is disposed here,
        /// so only one city is taken per prompt, even though it listens in Multiple mode.
        /// </summary>
        void _recogStop_SpeechRecognized(object sender, SpeechRecognizedEventArgs e)
        {
            _stopPosition = e.Result.Text; // get the postion the user speaks
            // unsubscribe the previous repeater handlers
            _repeater.SpeechRecognized -= _repeater_Start_SpeechRecognized;
            // Both repeater handlers are removed before one is added, so a yes or no reaches only
            // the handler for the destination. Removing a handler that is not attached does
            // nothing.
            _repeater.SpeechRecognized -= _repeater_Stop_SpeechRecognized;
            // listen for spoken positions
            _repeater.SpeechRecognized += new EventHandler<SpeechRecognizedEventArgs>(_repeater_Stop_SpeechRecognized);

            // dispose the _recogPosition engine
            _recogPosition.Dispose();

            // try to start the async _repeater-engine
            try
            {
                // recognize speech
                _repeater.RecognizeAsync(RecognizeMode.Multiple);
                // tell the user what has been saved for the stop position
                _synthesizer.SpeakAsync("The stop position of your choice is " + _stopPosition + ". Is not it? Say yes or no.");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        /// <summary>
        /// This handles the answer to the destination prompt. RecognizeAsyncCancel stops listening
        /// at once, without waiting for the current recognition to finish. It runs first so one
        /// answer cannot raise the events twice.
        /// </summary>
        void _repeater_Stop_SpeechRecognized(object sender, SpeechRecognizedEventArgs e)
        {
            // tell the repeater engine to stop
            _repeater.RecognizeAsyncCancel();

            // check user input and deciede how to proceed
            if (e.Result.Text == "yes")
            {
                _synthesizer.SpeakAsync("The stop position of your choice is " + _stopPosition + ".");

                // Send args to subscriber of the event
                if (StopPositionRecognized != null)
                    StopPositionRecognized(this, new MapRoutePositionEventArgs() { CurrentPosition = _stopPosition });
                // Sende args to subscriber of the event
                if (NavigationCanStart != null)
                {
                    // The start here is whatever was last recognised for the start, so subscribers
                    // should not assume it was confirmed.
                    NavigationCanStart(
                        this,
                        new MapRoutePositionEventArgs() 
                        { 
                            CurrentPosition = _stopPosition, 
                            StartPosition = _startPosition, 
                            StopPosition = _stopPosition 
                        });
                }
            }
            if (e.Result.Text == "no")
            {
                // "No" restarts the prompt with a new engine, so the question repeats until the
                // answer is yes.
                Planning_StopPosition();
            }

            if (e.Result.Text == "cancel")
            {
                // This releases all three engines, so the prompts cannot run again on this
                // instance.
                Dispose();
            }
        }

        /// <summary>
        /// Handles the first city heard after the start prompt. This engine is disposed after one
        /// result, like the destination engine.
        /// </summary>
        private void _recogStart_SpeechRecognized(object sender, System.Speech.Recognition.SpeechRecognizedEventArgs e)
        {
            // This is kept even before the user confirms it; a later "no" and a new recognition
            // overwrite it.
            _startPosition = e.Result.Text; // get the postion the user speaks
            // unsubscribe the previous repeater handlers, so a yes or no reaches only the handler
            // for the start
            _repeater.SpeechRecognized -= _repeater_Start_SpeechRecognized;
            _repeater.SpeechRecognized -= _repeater_Stop_SpeechRecognized;
            // listen for spoken positions
            _repeater.SpeechRecognized += new EventHandler<SpeechRecognizedEventArgs>(_repeater_Start_SpeechRecognized);

            // dispose the _recogPosition engine
            _recogPosition.Dispose();

            // try to start the async _repeater-engine
            try
            {
                // recognize speech
                _repeater.RecognizeAsync(RecognizeMode.Multiple);
                // tell the user what has been saved for the start position
                _synthesizer.SpeakAsync("The start position of your choice is " + _startPosition + ". Is not it? Say yes or no.");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        /// <summary>
        /// This handles the answer to the start prompt. Cancelling first keeps a repeated "yes"
        /// from raising StartPositionRecognized more than once.
        /// </summary>
        private void _repeater_Start_SpeechRecognized(object sender, SpeechRecognizedEventArgs e)
        {
            // tell the repeater engine to stop
            _repeater.RecognizeAsyncCancel();

            // check user input and deciede how to proceed
            if (e.Result.Text == "yes")
            {
                _synthesizer.SpeakAsync("The start position of your choice is " + _startPosition + ".");

                // Send args to subscriber of the event
                if (StartPositionRecognized != null)
                    StartPositionRecognized(this, new MapRoutePositionEventArgs() { CurrentPosition = _startPosition });
            }
            if (e.Result.Text == "no")
            {
                // "No" asks for the start again with a new engine.
                Planning_StartPosition();
            }

            if (e.Result.Text == "cancel")
            {
                // This releases the engines in the same way as the destination handler.
                Dispose();
            }
        }
    }
}
