using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

using CompetitionRepository;
using CompetitionStopwatch;

using PGK.Extensions;

namespace CompetitionStopwatch.Controls
{
    /// <summary>
    /// Interaction logic for Clock.xaml
    /// </summary>
    public partial class Clock : UserControl
    {
        /// <summary>
        /// The property changed event handler
        /// </summary>
        public event EventHandler PropertyChanged;

        /// <summary>
        /// Gets or Sets the current race
        /// </summary>
        public Race CurrentSelectedRace
        {
            get { return currentSelectedRace; }
            set { currentSelectedRace = value; }
        }

        Race currentSelectedRace;

        TimeSpan currentValue;

        Competition currentCompetition;

        bool isRunning;

        /// <summary>
        /// Gets or Sets the current time value.
        /// </summary>
        public TimeSpan CurrentValue
        {
            get { return currentValue; }
            set
            {
                // While the clock is stopped, assignments are ignored, so the shown and recorded
                // time stays at the value it had when Stop was called.
                if (isRunning)
                {
                    this.lblTime.Content = value.FormatToNiceTime();
                    currentValue = value;
                }
            }
        }

        /// <summary>
        /// Gets or Sets the current competition
        /// </summary>
        public Competition CurrentCompetition
        {
            get { return currentCompetition; }
            set
            {
                // The field is set first, so a selection that the new item source clears is not
                // recorded in the old competition. A null competition throws at the item source.
                currentCompetition = value;
                this.cbTeam.ItemsSource = value.Teams;
            }
        }

        /// <summary>
        /// Gets or Sets the state of the clock.
        /// </summary>
        public bool IsRunning
        {
            get { return isRunning; }
            set { isRunning = value; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public Clock()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Starts the clock.
        /// </summary>
        public void Run()
        {
            isRunning = true;
        }
        /// <summary>
        /// Stops the clock.
        /// </summary>
        public void Stop()
        {
            isRunning = false;
            // Team selection starts disabled on load and is enabled only here. Run does not change
            // it.
            this.cbTeam.IsEnabled = true;
        }        

        /// <summary>
        /// Choosing a team records the current clock value for that team in the selected race,
        /// saves the competition and notifies listeners. Choosing the same team again overwrites
        /// its earlier time.
        /// </summary>
        private void cbTeam_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The race is matched with ==, not by name. If the selected race is not in this
            // competition, nothing is recorded, saved or signalled.
            var races = from x in this.currentCompetition.Races
                        where x == this.CurrentSelectedRace
                        select x;

            //check if there is a races with this name..
            if (races.Any())
            {
                //Get the current race..
                var race = races.First();

                //Attach a new list to the race if there is no one..
                if (race.Results.IsNull())
                {
                    race.Results = new List<TeamResult>();
                }

                //Check if the selected team already has a result..
                var existingTeamResult = from x in race.Results
                                         where x.Team == (Team)this.cbTeam.SelectedItem
                                         select x;

                if (existingTeamResult.Any())
                {
                    // Overwriting keeps at most one result per team and race.
                    existingTeamResult.First().RaceTime = this.CurrentValue;
                }
                else
                {
                    //Create the new result..
                    var result = new TeamResult { Id = Guid.NewGuid(), RaceTime = this.CurrentValue, Team = ((Team)this.cbTeam.SelectedItem) };

                    race.Results.Add(result);
                }

                //Save it
                new Competition().StoreCompetition(this.currentCompetition);
                
                // This is raised only after the save, so listeners see the updated results.
                FirePropertyEvent();
            }
        }

        private void FirePropertyEvent()
        {
            if (PropertyChanged.IsNotNull())
            {
                this.PropertyChanged(this, new EventArgs());
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            this.cbTeam.IsEnabled = false;
        }
    }
}
