/*
 * Lets the user add, delete and save the teams of one competition through a list box. Assigning
 * CurrentCompetition copies its Teams into an observable collection that serves as the list's
 * source. Every change updates that collection and raises PropertyChanged for CurrentCompetition.
 * Deleting a team stores the competition immediately. The save button copies the list back into
 * Teams, stores the competition and then raises ModalWindowShouldBeClosed.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Animation;
using System.ComponentModel;
using CompetitionRepository;
using CompetitionStopwatch.Properties;
using PGK.Extensions;

namespace CompetitionStopwatch.Controls
{
    /// <summary>
    /// Interaction logic for Teams.xaml
    /// </summary>
    public partial class Teams : UserControl, INotifyPropertyChanged
    {
        #region Members

        #region Events
        /// <summary>
        /// Event that is fired, when the competition changed.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        public event EventHandler ModalWindowShouldBeClosed;
        #endregion

        private Competition currentCompetition;
        /// <summary>
        /// Observable copy shown by the list box, so inserts and deletes appear without rebinding.
        /// </summary>
        private ObservableCollection<Team> teams;
        #endregion

        public Competition CurrentCompetition
        {
            get
            {
                return currentCompetition;
            }
            set
            {
                currentCompetition = value;
                // The assigned competition must not be null. A null team list is replaced by an
                // empty one before copying.
                if (value.Teams.IsNull())
                {
                    value.Teams = new List<Team>();
                }
                this.teams = new ObservableCollection<Team>();
                value.Teams.ForEach(t => this.teams.Add(t));
                lstBoxTeams.ItemsSource = this.teams;
            }
        }

        #region Construction
        public Teams()
        {
            InitializeComponent();
        }
        #endregion

        private void btInsert_Click(object sender, RoutedEventArgs e)
        {
            // The team that InsertTeam returns is the one added to the view.
            var newTeam = new Team().InsertTeam(this.CurrentCompetition, new Team() { Name = tbTeamName.Text });
            this.teams.Add(newTeam);
            tbTeamName.Clear();
            FireCurrentCompChanged();
        }

        /// <summary>
        /// Signals listeners bound to CurrentCompetition that it has changed.
        /// </summary>
        private void FireCurrentCompChanged()
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs("CurrentCompetition"));
            }
        }

        private void Image_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            if (currentCompetition.IsNotNull())
            {
                // Each row's image carries that row's Team as its DataContext.
                var team = (sender as Image).DataContext as Team;
                // The team is taken out of both the competition and the view before storing,
                // keeping them in step.
                currentCompetition.Teams.Remove(team);
                this.teams.Remove(team);
                new Competition().StoreCompetition(currentCompetition);
                FireCurrentCompChanged();
            }
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Without a competition, the click does nothing and the host is not asked to close.
            if (currentCompetition.IsNotNull())
            {
                // Rebuilds Teams from whatever the list currently shows.
                currentCompetition.Teams = (lstBoxTeams.ItemsSource as IEnumerable<Team>).ToList();
                new Competition().StoreCompetition(currentCompetition);
                FireCurrentCompChanged();
                if (ModalWindowShouldBeClosed != null)
                {
                    ModalWindowShouldBeClosed(this, new EventArgs());
                }
            }
        }
    }
}
