using System;
using System.Collections.Generic;
using LoungeRepo;

namespace CompetitionRepository
{
    public class Team
    {
        public Team()
		{
		}

        public Guid Id { get; set; }
        public string Name { get; set; }

        /// <summary>
        /// Gives the team an identifier if it has none, appends it to the competition and saves the
        /// whole competition; nothing is stored for the team on its own.
        /// </summary>
        public Team InsertTeam(Competition competiton, Team team)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            // An unset Guid prints as all zeros, so only teams without an identifier get a new
            // one.
            if (team.Id.ToString() == "00000000-0000-0000-0000-000000000000")
            {
                var id = Guid.NewGuid();
                team.Id = id;
            }

            // Teams may be null on a new or reloaded competition, so a list is created on the
            // first insert.
            if (competiton.Teams.IsNotNull())
                competiton.Teams.Add(team);
            else
                competiton.Teams = new List<Team>() { team };

            compRepo.Store(competiton, competiton.Id.ToString());
            
            return team;
        }
    }
}
