/*
 * Lets the user add, delete and save the races of one competition through a list box. Setting
 * CurrentCompetition copies its Races into an observable collection that is bound to the list.
 * Each change updates that collection and then raises PropertyChanged for CurrentCompetition. A
 * delete stores the competition at once, while the save button writes the list contents back into
 * Races, stores the competition and asks the host to close the window.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CompetitionRepository;
using PGK.Extensions;

namespace CompetitionStopwatch.Controls
{
    /// <summary>
    /// Interaction logic for Races.xaml
    /// </summary>
    public partial class Races : UserControl, INotifyPropertyChanged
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
        /// View copy of the competition's races. It is the list box's ItemsSource, so adds and
        /// removes show up at once.
        /// </summary>
        private ObservableCollection<Race> races;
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
                // value must not be null. A missing list becomes an empty one so the copy below
                // works.
                if (value.Races.IsNull())
                {
                    value.Races = new List<Race>();
                }
                this.races = new ObservableCollection<Race>();
                value.Races.ForEach(t => this.races.Add(t));
                lstBoxRaces.ItemsSource = this.races;
            }
        }

        #region Construction
        public Races()
        {
            InitializeComponent();
        }
        #endregion

        private void btnInsertRace_Click(object sender, RoutedEventArgs e)
        {
            // The race returned by InsertRace, not the one built here, goes into the list.
            var newRace = new Race().InsertRace(this.CurrentCompetition, new Race() { Name = tbNewRace.Text });
            this.races.Add(newRace);
            tbNewRace.Clear();
            FireCurrentCompChanged();
        }

        /// <summary>
        /// Tells bound listeners to read CurrentCompetition again.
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
                // The clicked image sits in a list row, so its DataContext is that row's Race.
                var race = (sender as Image).DataContext as Race;
                // Removed from both lists so the stored competition and the view stay matched.
                currentCompetition.Races.Remove(race);
                this.races.Remove(race);
                new Competition().StoreCompetition(currentCompetition);
                FireCurrentCompChanged();
            }
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // When no competition is set, nothing is stored and the window stays open.
            if (currentCompetition.IsNotNull())
            {
                // The list's contents replace the competition's old race list.
                currentCompetition.Races = (lstBoxRaces.ItemsSource as IEnumerable<Race>).ToList();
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
