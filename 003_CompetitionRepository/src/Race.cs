/*
 * Describes a race with its ordering number and team results. InsertRace adds a race to a
 * competition and then stores the whole competition under its Id.
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Core;

namespace CompetitionRepository
{
    public class Race
    {
        public Guid Id { get; set; }
        public int OrderId { get; set; }
        public string Name { get; set; }
        public List<TeamResult> Results { get; set; }

        public Race()
		{
		}

        public Race InsertRace(Competition competition, Race race)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            if (race.Id == Guid.Empty)
            {
                race.Id = Guid.NewGuid();
            }

            // A null Races list is replaced by a new list holding just this race. The race is not
            // checked for duplicates, so inserting it twice adds it twice.
            if (competition.Races.IsNotNull())
                competition.Races.Add(race);
            else
                competition.Races = new List<Race>() { race };

            compRepo.Store(competition, competition.Id.ToString());
            
            return race;
        }
    }
}
