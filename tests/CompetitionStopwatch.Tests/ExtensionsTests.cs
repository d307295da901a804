/*
 * Tests two CompetitionStopwatch extension methods: FormatToNiceTime, whose output depends on the
 * current culture, and Log, which appends exceptions to Errors.log.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using Xunit;

namespace CompetitionStopwatch.Tests
{
    public class ExtensionsTests
    {
        [Fact]
        public void FormatToNiceTimeRoundsToHundredthsAndTurnsTheDecimalCommaIntoAColon()
        {
            // The thread culture is changed below, so it is saved here and restored in finally.
            var culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-CH");
                // 7456 ms is 7.456 s, rounded to 07.46; de-CH keeps the point, while de-DE's comma
                // becomes a colon, and 61999 ms rounds to 62:00 without rolling over into minutes.
                Assert.Equal("07.46", TimeSpan.FromMilliseconds(7456).FormatToNiceTime());
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                Assert.Equal("07:46", TimeSpan.FromMilliseconds(7456).FormatToNiceTime());
                Assert.Equal("62:00", TimeSpan.FromMilliseconds(61999).FormatToNiceTime());
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void LogAppendsTheExceptionToErrorsLogInItsFolder()
        {
            var appData = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            // A new temp folder keeps entries from earlier runs out of the log that is read below.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", appData);

            new InvalidOperationException("first").Log();
            new ArgumentException("second").Log();

            var log = File.ReadAllText(Path.Combine(appData, "CompetitionStopwatchLog", "Errors.log"));
            Assert.Contains("InvalidOperationException: first", log);
            Assert.Contains("ArgumentException: second", log);
        }
    }
}
