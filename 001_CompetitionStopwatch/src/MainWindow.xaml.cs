/*
 * Runs the main window of a competition stopwatch: on load it reloads the last competition whose
 * id is stored in settings, or opens the competition management dialog if there is none. Every
 * change of competition, whether from that dialog or from the team and race controls, goes through
 * SetCurrentCompetition, which rebinds the child controls, selects the first race, updates which
 * ribbon buttons are enabled and rebuilds the clocks. Start (button or Return) runs one shared
 * timer whose ticks push the elapsed time to every clock. Stop (button or Space) halts the clocks
 * one at a time in panel order, and after the last one the user assigns a team to each clock.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Shell;
using CompetitionRepository;
using Microsoft.Windows.Controls;
using Microsoft.Windows.Controls.Ribbon;
using CompetitionStopwatch.Controls;
using PGK.Extensions;
using CompetitionStopwatch.Properties;

#endregion

namespace CompetitionStopwatch {
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : RibbonWindow {
        /// <summary>
        /// Grows by 0.1 on each timer tick to animate the taskbar progress bar while the timer
        /// runs, and wraps back to 0.1 once it passes 1.
        /// </summary>
        private double taskBarProgressValue;
        /// <summary>
        /// One timer drives all clocks; its Tick handler fans the elapsed time out to every clock
        /// in PanelClocks.
        /// </summary>
        private CompetitionTimer timer;
        private Competition currentCompetition;
        public Race currentRace;

        /// <summary>
        /// The setter only stores the competition; it does not rebind the controls, so callers must
        /// still run SetCurrentCompetition, as RibbonWindow_Loaded does.
        /// </summary>
        public Competition CurrentCompetition {
            get { return currentCompetition; }
            set { currentCompetition = value; }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MainWindow"/> class.
        /// </summary>
        public MainWindow() {
            InitializeComponent();
            ctrlCompManage.PropertyChanged += compManage_PropertyChanged;
            timer = new CompetitionTimer();
            timer.Tick += timer_Tick;
            // Normal is the starting point of the Normal, Paused, Error colour cycle in
            // ProgressTaskBar.
            TaskbarItemInfo.ProgressState = TaskbarItemProgressState.Normal;
            taskBarProgressValue = 0;
        }

        /// <summary>
        ///     Event Handler wenn die Rennen, aus dem ControlUseer Competition Management, zugewiesen werden
        /// </summary>
        /// <param name="sender"> Das ControlUseer Competition Management </param>
        /// <param name="e"> Der EventHandler </param>
        private void compManage_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            currentCompetition = (sender as CompetitionManagement).CurrentCompetition;
            // Persists the chosen id so RibbonWindow_Loaded can reopen this competition on the
            // next start.
            Settings.Default.LastCompetition = currentCompetition.Id.ToString();
            Settings.Default.Save();
            SetCurrentCompetition(currentCompetition);
            SelectFirstRace();
            ModalCompManagement.Close();
        }

        /// <summary>
        ///     Aktiviert oder deaktiviert die Menüpunkte, je nach dem welche Elemente schon in der Datenbank vorhanden sind.
        /// </summary>
        private void RibbonEnableCheck() {
            // Without a competition nothing can be managed, so both button groups are disabled.
            if (currentCompetition.IsNull()) {
                SetRibbonButtonsEnablity(false);
                SetTeamsRacesButtonsEnablity(false);
            }
            else {
                // Timing needs at least one race and one team; the two labels tell the user which
                // of them is still missing.
                if (currentCompetition.Races.IsNotNull() && currentCompetition.Teams.IsNotNull()) {
                    SetRibbonButtonsEnablity(currentCompetition.Races.Any() && currentCompetition.Teams.Any());

                    labelNoRaces.Visibility = currentCompetition.Races.Any()
                                                  ? Visibility.Hidden
                                                  : Visibility.Visible;
                    labelNoTeams.Visibility = currentCompetition.Teams.Any()
                                                  ? Visibility.Hidden
                                                  : Visibility.Visible;
                }
                else {
                    SetRibbonButtonsEnablity(false);

                    labelNoRaces.Visibility = Visibility.Visible;
                    labelNoTeams.Visibility = Visibility.Visible;
                }
                // Team and race management stays available for any loaded competition, even an
                // empty one, so the user can fill it in.
                SetTeamsRacesButtonsEnablity(true);
            }
        }

        private void SetRibbonButtonsEnablity(bool isEnabled) {
            ButtonStart.IsEnabled = isEnabled;
            ButtonStop.IsEnabled = isEnabled;
            ButtonResults.IsEnabled = isEnabled;
            ComboBoxRaceSelector.IsEnabled = isEnabled;
            NumericUpDownClockCount.IsEnabled = isEnabled;
            // The results view is shown or hidden together with the timing buttons.
            if(isEnabled) {
                ctrlResults.Visibility = Visibility.Visible;
            } else {
                ctrlResults.Visibility = Visibility.Hidden;
            }
        }

        private void SetTeamsRacesButtonsEnablity(bool isEnabled) {
            ButtonTeamManag.IsEnabled = isEnabled;
            ButtonRaceManag.IsEnabled = isEnabled;
        }


        private void SelectFirstRace() {
            if (currentCompetition.IsNotNull()) {
                // With no races the selection is left unchanged.
                if (currentCompetition.Races.Any()) {  ComboBoxRaceSelector.SelectedItem = currentCompetition.Races.First(); }
            }
        }

        /// <summary>
        /// The order matters: the races must be bound and a race selected before RibbonEnableCheck
        /// and InsertClocks run, because InsertClocks only builds clocks when a race is selected.
        /// </summary>
        private void SetCurrentCompetition(Competition competition) {
            MainPanel.DataContext = competition;
            ctrlTeams.CurrentCompetition = competition;
            ctrlRaces.CurrentCompetition = competition;
            ctrlResults.CurrentCompetition = competition;
            // The certificates control gets the same result table that the results control holds.
            ctrlCertificates.ResultTable = ctrlResults.ResultTable;
            // Limits the clock count to the team count; with 4 teams at most 4 clocks can be
            // requested.
            NumericUpDownClockCount.Maximum = competition.Teams.Count;
            ComboBoxRaceSelector.ItemsSource = competition.Races;
            SelectFirstRace();
            RibbonEnableCheck();
            InsertClocks();
        }

        /// <summary>
        ///     Wenn die Applikation geladen wird
        /// </summary>
        /// <param name="sender"> </param>
        /// <param name="e"> Der EventHandler </param>
        private void RibbonWindow_Loaded(object sender, RoutedEventArgs e) {
            string lastCompetition = Settings.Default.LastCompetition;
            // An empty setting means no competition has been chosen yet.
            if (lastCompetition.IsNotEmpty()) {
                // An exception from parsing the stored id, loading the competition or setting it up
                // is swallowed and drops the competition, so the management dialog opens below.
                try {
                    CurrentCompetition = (new Competition()).GetCompetition(new Guid(lastCompetition));
                    SetCurrentCompetition(currentCompetition);
                }
                catch {
                    CurrentCompetition = null;
                }
            }

            // When nothing was loaded, the management dialog is opened so the user must pick or
            // create a competition first.
            if (currentCompetition.IsNull()) {
                ModalCompManagement.Show();
                SetRibbonButtonsEnablity(false);
                SetTeamsRacesButtonsEnablity(false);
            } else {
                SetTeamsRacesButtonsEnablity(true);   
            }
            RibbonEnableCheck();
        }

        /// <summary>
        ///     Stoppt das aktuell Laufende Rennen
        /// </summary>
        /// <param name="sender"> </param>
        /// <param name="e"> </param>
        private void ButtonStop_Click(object sender, RoutedEventArgs e) { StopNextClock(); }

        /// <summary>
        ///     Startet den Timer
        /// </summary>
        /// <param name="sender"> </param>
        /// <param name="e"> </param>
        private void ButtonStart_Click(object sender, RoutedEventArgs e) { StartTimer(); }

        /// <summary>
        ///     Startet den Timer
        /// </summary>
        private void StartTimer() {
            // The guard stops a second Start, from the button or the Return key, from restarting a
            // timer that is already running; every clock is flagged as running before the timer
            // starts.
            if (timer.IsRunning == false) {
                foreach (Clock clock in PanelClocks.Children) {
                    clock.IsRunning = true;
                }
                timer.Start();
            }
        }

        /// <summary>
        ///     schreibt die Zeit auf Die Stopuhren
        /// </summary>
        /// <param name="sender"> </param>
        /// <param name="e"> </param>
        private void timer_Tick(object sender, TimerEventArgs e) {
            // The same elapsed value is assigned to every clock in the panel, whatever its running
            // flag.
            foreach (Clock clock in PanelClocks.Children) {
                clock.CurrentValue = e.Zeit;
            }
            ProgressTaskBar();
        }

        /// <summary>
        /// The bar fills by 0.1 per tick until the sum passes 1, after ten or eleven ticks
        /// depending on floating-point rounding, and then restarts at 0.1 and changes colour. The
        /// three ifs run in sequence and all test the current state: Error gives Normal, Normal
        /// gives Paused, Paused gives Error, and any other state (None, Indeterminate) falls back
        /// to Error.
        /// </summary>
        private void ProgressTaskBar() {
            taskBarProgressValue += .1;
            TaskbarItemInfo.ProgressValue = taskBarProgressValue;
            if (taskBarProgressValue > 1) {
                taskBarProgressValue = .1;
                TaskbarItemProgressState progressState = TaskbarItemProgressState.Error;
                if (TaskbarItemInfo.ProgressState == TaskbarItemProgressState.Error) {
                    progressState = TaskbarItemProgressState.Normal;
                }
                if (TaskbarItemInfo.ProgressState == TaskbarItemProgressState.Normal) {
                    progressState = TaskbarItemProgressState.Paused;
                }
                if (TaskbarItemInfo.ProgressState == TaskbarItemProgressState.Paused) {
                    progressState = TaskbarItemProgressState.Error;
                } 
                TaskbarItemInfo.ProgressState = progressState;
            }
        }

        #region event Handler

        /// <summary>
        ///     Der Eventhandler der das ControlUser Competition Management öffnet
        /// </summary>
        /// <param name="sender"> Das Steuerelement </param>
        /// <param name="e"> Der EventHandler </param>
        private void ButtonNewDoc_Click(object sender, RoutedEventArgs e) { ModalCompManagement.Show(); }

        /// <summary>
        ///     Der Eventhandler der das ControlUser Team-Managemen aufruft
        /// </summary>
        /// <param name="sender"> Das Steuerelement </param>
        /// <param name="e"> Der EventHandler </param>
        private void ButtonTeamManag_Click(object sender, RoutedEventArgs e) { ModalTeamManagement.Show(); }

        /// <summary>
        ///     Der Eventhandler der das ControlUser Rennen-Managemen aufruft
        /// </summary>
        /// <param name="sender"> Das Steuerelement </param>
        /// <param name="e"> Der EventHandler </param>
        private void ButtonRaceManag_Click(object sender, RoutedEventArgs e) { ModalRacesManagement.Show(); }

        #endregion

        #region ClockPanel

        /// <summary>
        ///     Setzt die Stopuhren ins WrapPanel
        /// </summary>
        private void InsertClocks() {
            // Clears the panel and builds the requested number of clocks from scratch, so any
            // times and team choices already on the clocks are lost.
            if (PanelClocks.IsNotNull() && NumericUpDownClockCount.Value.IsNotNull() && ComboBoxRaceSelector.SelectedItem.IsNotNull()) {
                // The control's value is converted through its string form to get the clock count.
                int number = NumericUpDownClockCount.Value.ToString().ConvertTo<int>();
                PanelClocks.Children.Clear();
                for (int i = 0; i < number; i++) {
                    var clock = new Clock();
                    clock.CurrentCompetition = currentCompetition;
                    clock.PropertyChanged += clock_PropertyChanged;
                    // SelectionBoxItem is the race currently shown in the selector; an empty
                    // string means none is shown, and the clock is then left without a race.
                    if (ComboBoxRaceSelector.SelectionBoxItem.ToString() != "") {
                        clock.CurrentSelectedRace = (Race) ComboBoxRaceSelector.SelectionBoxItem;
                    }
                    PanelClocks.Children.Add(clock);
                }
                labelDescription.Visibility = Visibility.Visible;
            }
        }

        /// <summary>
        ///     Eventhandler für die Zeitauswahl
        /// </summary>
        /// <param name="sender"> Die Stopuhr </param>
        /// <param name="e"> Der EventHandler </param>
        private void clock_PropertyChanged(object sender, EventArgs e) {
            // Hands the competition to the results control again each time a clock reports a
            // change.
            ctrlResults.CurrentCompetition = CurrentCompetition;

            var selectedTeam = (sender as Clock).cbTeam.SelectedItem as Team;

            foreach (Clock clock in PanelClocks.Children) {
                if (clock.cbTeam.SelectedItem.IsNull()) {
                    var list = ((List<Team>) clock.cbTeam.ItemsSource).ToList();
                    list.Remove(selectedTeam);
                    clock.cbTeam.ItemsSource = list;
                }
            }
            // Once every clock has a team, the prompt is hidden and the taskbar indicator is
            // cleared.
            if (AllClocksHasATeam()) {
                labelSetTeamResults.Visibility = Visibility.Hidden;
                TaskbarItemInfo.ProgressState = TaskbarItemProgressState.None;
            }
        }

        /// <summary>
        /// Returns true for an empty panel, because no clock lacks a team.
        /// </summary>
        private bool AllClocksHasATeam() {
            foreach (Clock clock in PanelClocks.Children) {
                if (clock.cbTeam.SelectedItem.IsNull()) {
                    return false;
                }
            }
            return true;
        }

        #region Hotkeys

        public event PropertyChangedEventHandler PropertyChanged;

        public void OnPropertyChanged(PropertyChangedEventArgs e) {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null) handler(this, e);
        }

        private void RibbonWindow_KeyDown(object sender, KeyEventArgs e) {
            // The hotkeys only work while all four modal windows are closed, so Return or Space
            // typed inside a dialog does not start or stop timing.
            if (ModalCompManagement.WindowState == Microsoft.Windows.Controls.WindowState.Closed && ModalTeamManagement.WindowState == Microsoft.Windows.Controls.WindowState.Closed && ModalRacesManagement.WindowState == Microsoft.Windows.Controls.WindowState.Closed && ModalCertificates.WindowState == Microsoft.Windows.Controls.WindowState.Closed) {
                if (e.Key == Key.Return) {
                    StartTimer();
                }
                if (e.Key == Key.Space) {
                    StopNextClock();
                }
            }
        }

        /// <summary>
        /// Each call stops the first running clock in panel order, so repeated presses stop the
        /// clocks one after another. clockCount records the position of the clock being checked.
        /// When the stopped clock is the last child (for example the third press with 3 clocks),
        /// the shared timer stops, the team prompt appears and the taskbar shows indeterminate
        /// progress. If no clock is running, nothing happens.
        /// </summary>
        private void StopNextClock() {
            bool runningClockWasFound = false;
            int clockCount = 0;
            foreach (Clock clock in PanelClocks.Children) {
                clockCount += 1;
                if (runningClockWasFound == false) {
                    if (clock.IsRunning) {
                        clock.Stop();
                        // The stopped clock takes the race selected at that moment.
                        clock.CurrentSelectedRace = (Race) ComboBoxRaceSelector.SelectedItem;
                        runningClockWasFound = true;
                        if (clockCount == PanelClocks.Children.Count) {
                            timer.Stop();
                            labelSetTeamResults.Visibility = Visibility.Visible;
                            TaskbarItemInfo.ProgressState = TaskbarItemProgressState.Indeterminate;
                        }
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Changing the clock count rebuilds all clocks, which discards the current times.
        /// </summary>
        private void NumericUpDownClockCount_ValueChanged(object sender, RoutedPropertyChangedEventArgs<object> e) { InsertClocks(); }

        #endregion

        /// <summary>
        /// The teams control reports an edited competition, and all views are rebound to it.
        /// </summary>
        private void ctrlTeams_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            currentCompetition = (sender as Teams).CurrentCompetition;
            SetCurrentCompetition(currentCompetition);
        }
        /// <summary>
        /// The same rebinding happens for changes made in the races control.
        /// </summary>
        private void ctrlRaces_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            currentCompetition = (sender as Races).CurrentCompetition;
            SetCurrentCompetition(currentCompetition);
        }

        private void ButtonResults_Click(object sender, RoutedEventArgs e) {
            // Refreshes the certificates control's table from the results control before the
            // dialog opens.
            ctrlCertificates.ResultTable = ctrlResults.ResultTable;
            ModalCertificates.Show();
        }

        private void labelNoRaces_Click(object sender, RoutedEventArgs e) {
            ModalRacesManagement.Show();
        }

        private void labelNoTeams_Click(object sender, RoutedEventArgs e) {
            ModalTeamManagement.Show();
        }

        /// <summary>
        /// Each managing control asks the window to close the modal dialog that hosts it.
        /// </summary>
        private void ctrlTeams_ModalWindowShouldBeClosed(object sender, EventArgs e) {
            ModalTeamManagement.Close();
        }

        private void ctrlRaces_ModalWindowShouldBeClosed(object sender, EventArgs e) {
            ModalRacesManagement.Close();
        }

        private void ctrlCertificates_ModalWindowShouldBeClosed(object sender, EventArgs e) {
            ModalCertificates.Close();
        }

        /// <summary>
        /// Resets the run: rebuilds the clocks with no times or teams, stops the timer and hides
        /// the team prompt.
        /// </summary>
        private void ButtonClear_Click(object sender, RoutedEventArgs e) {
            InsertClocks();
            timer.Stop();
            labelSetTeamResults.Visibility = Visibility.Hidden;
        }
    }
}
