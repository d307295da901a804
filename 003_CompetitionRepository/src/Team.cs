/*
 * Describes a team. InsertTeam adds a team to a competition's Teams list and saves the entire
 * competition, not the team alone.
 */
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

        public Team InsertTeam(Competition competition, Team team)
        {
            var compRepo = Helpers.GetCompetitionRepository();
            // An unset Guid is Guid.Empty, so only teams without an identifier get a new one.
            if (team.Id == Guid.Empty)
            {
                team.Id = Guid.NewGuid();
            }

            // A null Teams list becomes a new list holding only this team. Repeated inserts of the
            // same team add duplicate entries.
            if (competition.Teams.IsNotNull())
                competition.Teams.Add(team);
            else
                competition.Teams = new List<Team>() { team };

            // The competition's own Id is the storage key, so it should be set first, for example
            // by StoreCompetition.
            compRepo.Store(competition, competition.Id.ToString());
            
            return team;
        }
    }
}
