/*
 * Checks that competitions stored through Competition's own methods read back correctly through a
 * fresh Competition instance. Field values and race results must survive, and a result's team must
 * be the same object as the matching team in Teams. Teams and races inserted later must be saved
 * with the competition, and storing an existing competition again must not list it twice.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

namespace CompetitionRepository.Tests
{
    public class CompetitionTests
    {
        /// <summary>
        /// xUnit creates a new instance for every test, so each test gets its own empty folder
        /// under the temp path.
        /// </summary>
        public CompetitionTests()
        {
            // The application data folder, where Helpers keeps the repository (Mono reads it from XDG_CONFIG_HOME).
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()));
        }

        /// <summary>
        /// The race result and the Teams list share one Team object, which lets the first test
        /// check that this sharing survives a reload; the tests read the Id of what
        /// StoreCompetition returns.
        /// </summary>
        private static Competition StoreCompetitionWithResult()
        {
            var team = new Team { Name = "Red" };
            var race = new Race { Name = "Heat 1", OrderId = 1, Results = new List<TeamResult> { new TeamResult { Team = team, RaceTime = TimeSpan.FromSeconds(12.5) } } };
            var competition = new Competition { Name = "Cup", Location = "Bern", Date = new DateTime(2011, 5, 1), Teams = new List<Team> { team }, Races = new List<Race> { race } };
            return competition.StoreCompetition(competition);
        }

        [Fact]
        public void StoredCompetitionReloadsInANewRepositoryWithTheSameTeamInstances()
        {
            var stored = StoreCompetitionWithResult();

            // A new Competition instance does the lookup, and NotSame below confirms that the
            // result is not the stored object handed back.
            var loaded = new Competition().GetCompetition(stored.Id);

            Assert.NotSame(stored, loaded);
            Assert.Equal("Cup", loaded.Name);
            Assert.Equal("Bern", loaded.Location);
            var result = loaded.Races.Single().Results.Single();
            Assert.Equal(TimeSpan.FromSeconds(12.5), result.RaceTime);
            // Same rather than Equal: the team reached through the result must be the very object
            // in loaded.Teams, not a second copy.
            Assert.Same(loaded.Teams.Single(), result.Team);
        }

        [Fact]
        public void InsertedTeamsAndRacesAreStoredWithTheCompetition()
        {
            var competition = new Competition { Name = "Cup" };
            // Stored before the inserts; the load below looks it up by competition.Id.
            competition.StoreCompetition(competition);

            var team = new Team().InsertTeam(competition, new Team { Name = "Blue" });
            new Race().InsertRace(competition, new Race { Name = "Final" });

            var loaded = new Competition().GetCompetition(competition.Id);
            // InsertTeam hands back the team with a non-empty Guid Id, and that same Id comes back
            // from the store.
            Assert.NotEqual(Guid.Empty, team.Id);
            Assert.Equal(team.Id, loaded.Teams.Single().Id);
            Assert.Equal("Final", loaded.Races.Single().Name);
        }

        [Fact]
        public void GetCompetitionsListsEveryStoredCompetitionOnceAfterStoringAgain()
        {
            var first = StoreCompetitionWithResult();
            var second = new Competition { Name = "League" };
            second.StoreCompetition(second);
            first.Name = "Cup 2";
            // Storing the renamed competition again must replace its entry, so the list holds Cup
            // 2 once and no leftover Cup.
            first.StoreCompetition(first);

            var names = new Competition().GetCompetitions().Select(c => c.Name).OrderBy(n => n);

            Assert.Equal(new[] { "Cup 2", "League" }, names);
        }
    }
}
