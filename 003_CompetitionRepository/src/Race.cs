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

        /// <summary>
        /// Gives the race an identifier if it has none, appends it to the competition's races and
        /// saves the whole competition under its Id. OrderId is kept as given.
        /// </summary>
        public Race InsertRace(Competition competiton, Race race)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            if (race.Id.ToString() == "00000000-0000-0000-0000-000000000000")
            {
                var id = Guid.NewGuid();
                race.Id = id;
            }

            // Races may be null until the first insert, so a one-item list is created then.
            if (competiton.Races.IsNotNull())
                competiton.Races.Add(race);
            else
                competiton.Races = new List<Race>() { race };

            compRepo.Store(competiton, competiton.Id.ToString());
            
            return race;
        }
    }
}
