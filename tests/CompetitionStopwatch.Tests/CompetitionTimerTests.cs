/*
 * Checks that calling Stop on a new CompetitionTimer that was never started leaves IsRunning
 * false.
 */
using Xunit;

namespace CompetitionStopwatch.Tests
{
    public class CompetitionTimerTests
    {
        [Fact]
        public void StopBeforeStartLeavesTheTimerIdle()
        {
            var timer = new CompetitionTimer();

            timer.Stop();

            Assert.False(timer.IsRunning);
        }
    }
}
