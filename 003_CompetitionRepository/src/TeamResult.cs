/*
 * Records one team's time in a race, held in Race.Results.
 */
using System;

namespace CompetitionRepository
{
    public class TeamResult
    {
        public Guid Id { get; set; }
        public Team Team { get; set; }
        public TimeSpan RaceTime { get; set; }

        public TeamResult()
		{
		}
    }
}
