/*
 * A WPF user control that lets the user choose an existing competition from a list or create a new
 * one from form fields. The chosen competition is exposed through CurrentCompetition, and
 * PropertyChanged is raised after each change so that bindings refresh. When the control loads, it
 * reads competitions from the repository and binds them to the list box. If none exist, it stores
 * a demo competition first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using CompetitionRepository;
using System.ComponentModel;
using System.Windows.Controls;
using PGK.Extensions;


namespace CompetitionStopwatch.Controls
{
    public partial class CompetitionManagement : UserControl, INotifyPropertyChanged
    {
        #region >> Property bindings

        /// <summary>
        /// Read-only for bindings. It is set only by creating a competition or by selecting one in
        /// the list, and each path then raises PropertyChanged with "CurrentCompetition".
        /// </summary>
        public Competition CurrentCompetition
        {
            get { return _CurrentCompetition; }
        }
        private Competition _CurrentCompetition;

        #endregion << Property bindings

        public event PropertyChangedEventHandler PropertyChanged;

        #region << Constructors >>

        /// <summary>
        /// Initializes a new instance of the <see cref="CompetitionManagement"/> class.
        /// </summary>
        public CompetitionManagement()
        {
            // required to initialize variables
            InitializeComponent();

        }

        #endregion

        private void btInsertComp_Click(object sender, RoutedEventArgs e)
        {
            // Name and location are both required. The date is optional and falls back to the
            // current time.
            if (tbCompLocation.Text.IsEmpty() || tbCompName.Text.IsEmpty())
            {
                MessageBox.Show("Bitte den Namen und den Ort der Veranstaltung angeben!");
                return;
            }

            // Read Values from form fields and store in the repository
            Competition competition = new Competition()
            {
                Date = calCompDate.SelectedDate.HasValue ? calCompDate.SelectedDate.Value : DateTime.Now,
                Name = tbCompName.Text,
                Location = tbCompLocation.Text
            };

            // The value returned by StoreCompetition, rather than the locally built object,
            // becomes the current competition.
            _CurrentCompetition = new Competition().StoreCompetition(competition);

            if (PropertyChanged!=null)
                PropertyChanged(this, new PropertyChangedEventArgs("CurrentCompetition"));

        }

        private void BindCompetitionList()
        {
            var dataAccess = new Competition();

            // Read competitions from database
            var competitions = dataAccess.GetCompetitions();

            // Create a demo competition
            if (!competitions.Any())
            {
                var demo = new Competition()
                {
                    Date = DateTime.Now,
                    Location = "Redmond",
                    Name = "Demo-Wettkampf",
                    Teams = new List<Team>{new Team{Name="Microsoft"},new Team{Name="Google"},new Team{Name="Apple"} },
                    Races = new List<Race>{new Race{Name="Lauf 1"},new Race{Name="Lauf 2"}}
                };

                dataAccess.StoreCompetition(demo);
                // The list is read again so the list box shows what the repository returns, not
                // the local demo object.
                competitions = dataAccess.GetCompetitions();
            }

            // Bind Data to list box
            lstboxCompetitions.ItemsSource = competitions;

            // Show controls or list
            if (competitions.Any())
            {
                lstboxCompetitions.Visibility = Visibility.Visible;
                labelVorhandeneComps.Visibility = Visibility.Collapsed;
            }
            else
            {
                // This branch runs only if storing the demo still left no competitions to read.
                // The list is then hidden and the label shown instead.
                lstboxCompetitions.Visibility = Visibility.Collapsed;
                labelVorhandeneComps.Visibility = Visibility.Visible;
            }
        }

        private void lstboxCompetitions_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The as-cast gives null when the selection is cleared, so CurrentCompetition can
            // become null and listeners must handle that.
            _CurrentCompetition = lstboxCompetitions.SelectedItem as Competition;

            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs("CurrentCompetition"));
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // WPF can raise Loaded more than once, for example when the control is re-added to the
            // visual tree, and each time the list is rebound.
            BindCompetitionList();
        }
    }
}
