/*
 * Turns a competition's recorded race times into a ranking table for display and a list of
 * certificate entries. Assigning CurrentCompetition does all the work: it gathers every team
 * result from races that have results, groups them per team, ranks teams by their best time, and
 * fills a DataTable with one column per race. The same pass fills ResultTable, and afterwards
 * decides the list's visibility and sets column widths.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Data;
using CompetitionRepository;
using PGK.Extensions;

namespace CompetitionStopwatch.Controls
{
    /// <summary>
    /// Interaction logic for Results.xaml
    /// </summary>
    public partial class Results : UserControl
    {
        /// <summary>
        /// Ergebnistabelle für die Urkunden.
        /// </summary>
        public List<CertificateData> ResultTable
        {
            get { return resultTable; }
            set { resultTable = value; }
        }

        /// <summary>
        /// Null until a competition is assigned; each assignment replaces it with a fresh list.
        /// </summary>
        List<CertificateData> resultTable;

        /// <summary>
        /// Gets or Sets the current datacontext (Competition)
        /// </summary>
        public Competition CurrentCompetition
        {
            get { return currentCompetition; }
            set
            {
                // A new list is created first so certificate entries from a previously assigned
                // competition never carry over.
                resultTable = new List<CertificateData>();
                currentCompetition = value;

                // This query is deferred and is re-run by each later loop over it; skipping races
                // whose Results are null keeps those loops from touching a null list.
                var races = from race in value.Races
                            where race.Results.IsNotNull()
                            select race;

                var allResults = from race in races
                                 from teamresult in race.Results
                                 select teamresult;

                // Groups by the Team object itself, and Bestzeit, the fastest single race, is what
                // sets the ranking below.
                var teamSum = (from singleResult in allResults
                               group singleResult by singleResult.Team).Select(
                               r => new
                               {
                                   Team = r.Key.Name,
                                   Results = r.ToList(),
                                   Bestzeit = r.Min(x=>x.RaceTime),
                                   TotalTimeMS = r.Sum(x=>x.RaceTime.TotalMilliseconds)
                               });

                var dataTable = new DataTable("CompetitionResults");

                DataColumn column;

                column = new DataColumn();
                column.DataType = Type.GetType("System.String");
                column.ColumnName = "Platz";
                column.ReadOnly = true;
                column.Unique = true;

                dataTable.Columns.Add(column);

                column = new DataColumn();
                column.DataType = Type.GetType("System.String");
                column.ColumnName = "Team";
                column.ReadOnly = true;
                column.Unique = true;

                dataTable.Columns.Add(column);

                // The race name is both the column header and the key used to fill the cell
                // further down.
                foreach (var race in races)
                {
                    column = new DataColumn();
                    column.DataType = Type.GetType("System.String");
                    column.ColumnName = race.Name;
                    column.ReadOnly = true;

                    dataTable.Columns.Add(column);
                }

                var i = 1;
                // Ascending best time gives the places: a team whose best is 0:58 gets Platz 1
                // ahead of one whose best is 1:02. On equal times the stable ordering keeps the
                // order in which the teams first appeared.
                foreach (var result in teamSum.OrderBy(x => x.Bestzeit))
                {
                    var row = dataTable.NewRow();
                    row["Team"] = result.Team;
                    row["Platz"] = i.ToString();
                    
                    // Holds one entry per ranked team, in place order, with that team's best time
                    // and the competition's date, place and name.
                    var data = new CertificateData
                    {
                        Position = i,
                        TeamName = result.Team,
                        Time = result.Results.Min(x => x.RaceTime).FormatToNiceTime(),
                        CompetitonDate = currentCompetition.Date.ToString("dd.MM.yyyy"),
                        CompetitonLocation = currentCompetition.Location,
                        CompetitonName = currentCompetition.Name
                    };

                    resultTable.Add(data);

                    i++;
                    foreach (var race in races)
                    {
                        // Matches by team name, and a race without a time for this team leaves its
                        // cell empty.
                        var teamResults = race.Results.Where(x => x.Team.Name == result.Team);

                        if (teamResults.Any())
                        {
                            row[race.Name] = teamResults.First().RaceTime.FormatToNiceTime();
                        }
                    }

                    dataTable.Rows.Add(row);
                }

                // Runs for every competition, so one without any times collapses the list.
                SetListVisibility();

                listViewResults.ItemsSource = dataTable.DefaultView;

                //Column size setup
                double width = 0;
                // The first two columns are place and team, and the others are races at 80 each.
                if (listViewResults.Columns.Count > 0)
                {
                    listViewResults.Columns[0].Width = 50;
                    listViewResults.Columns[1].Width = 100;
                }

                for (int j = 2; j < listViewResults.Columns.Count; j++)
                {
                    listViewResults.Columns[j].Width = 80;
                    width += listViewResults.Columns[j].Width.Value;
                }

                // With three races the list is 3 × 80 + 59 + 100 = 399 wide.
                listViewResults.Width = width + 59 + 100;
            }
        }

        Competition currentCompetition;

        /// <summary>
        /// Constructor.
        /// </summary>
        public Results()
        {
            InitializeComponent();
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            SetListVisibility();
        }

        private void SetListVisibility()
        {
            // The null check comes first, so before any competition is assigned the still-null
            // result list is never read.
            if (currentCompetition.IsNull() || !resultTable.Any())
            {
                listViewResults.Visibility = System.Windows.Visibility.Collapsed;
            }
            else
            {
                listViewResults.Visibility = System.Windows.Visibility.Visible;
            }
        }
    }
}
