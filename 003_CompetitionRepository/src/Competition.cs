/*
 * Models a competition with its races and teams and persists it in a file-backed repository, keyed
 * by the string form of its Id. Each call opens a new repository through Helpers. Setting Name
 * raises PropertyChanged with the property name "Name".
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Core;
using LoungeRepo.Core.Extensions;
using System.ComponentModel;

namespace CompetitionRepository
{
    public class Competition
    {
        private string name;

        public Competition()
		{
		}

        public event PropertyChangedEventHandler PropertyChanged;

        public void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // Checks for subscribers first, because invoking the event with no handlers attached
            // would throw a NullReferenceException.
            if (PropertyChanged != null) PropertyChanged(this, e);
        }

        public Guid Id { get; set; }
        public string Name
        {
            get { return name; }
            set
            {
                name = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Name"));
            }
        }
        public string Location { get; set; }
        public DateTime Date { get; set; }
        public List<Race> Races { get; set; }
        public List<Team> Teams { get; set; }

        public Competition StoreCompetition(Competition competition)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            // A competition without an Id gets a fresh Guid before storing, so the key is never
            // the empty Guid's string. An existing Id is kept, so storing again reuses the same
            // key.
            if (competition.Id == Guid.Empty)
            {
                competition.Id = Guid.NewGuid();
            }

            compRepo.Store(competition, competition.Id.ToString());
            
            return competition;
        }

        public IEnumerable<Competition> GetCompetitions()
        {
            var compRepo = Helpers.GetCompetitionRepository();
            // The extent of Competition objects is read only after the prefetch call, on the same
            // fresh repository instance.
            compRepo.PrefetchAllEntities();
            return compRepo.GetExtent<Competition>();
        }

        public Competition GetCompetition(Guid compId)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            // Loads with the same Guid string that StoreCompetition uses as the key.
            return compRepo.Load<Competition>(compId.ToString());
        }

    }
}
