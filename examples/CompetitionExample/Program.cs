/*
 * Runs the CompetitionRepository calls in order: store a new competition, insert two teams and a
 * race against it, add a result to the returned race, and store the competition again. It then
 * reads every competition back and prints each one's name, location, date, id, teams, and each
 * race's team times.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CompetitionRepository;

// Stores a competition with teams, races and a result through CompetitionRepository (LoungeRepo
// underneath), then lists every stored competition, read back from the files.
class Program
{
    static void Main()
    {
        var competition = new Competition { Name = "Spring Cup", Location = "Bern", Date = DateTime.Today };
        competition.StoreCompetition(competition);
        var red = new Team().InsertTeam(competition, new Team { Name = "Red" });
        new Team().InsertTeam(competition, new Team { Name = "Blue" });
        var heat = new Race().InsertRace(competition, new Race { Name = "Heat 1", OrderId = 1, Results = new List<TeamResult>() });
        heat.Results.Add(new TeamResult { Id = Guid.NewGuid(), Team = red, RaceTime = TimeSpan.FromSeconds(42.17) });
        // Stored a second time after the result was added directly to the race's Results list.
        competition.StoreCompetition(competition);

        foreach (var stored in new Competition().GetCompetitions())
        {
            Console.WriteLine("{0} ({1}, {2:d}) {3}", stored.Name, stored.Location, stored.Date, stored.Id);
            // A null Teams, Races or Results list prints as empty, for example "  Teams: " with
            // nothing after it.
            Console.WriteLine("  Teams: {0}", string.Join(", ", (stored.Teams ?? new List<Team>()).Select(t => t.Name)));
            foreach (var race in stored.Races ?? new List<Race>())
                Console.WriteLine("  Race {0}: {1}", race.Name,
                                  string.Join(", ", (race.Results ?? new List<TeamResult>()).Select(r => r.Team.Name + " " + r.RaceTime)));
        }
    }
}
