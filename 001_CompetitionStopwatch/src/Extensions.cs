/*
 * Extension helpers that format a TimeSpan as seconds with two decimals and append an exception,
 * with a timestamp, to an error log under the user's application data folder.
 */
using System;
using System.IO;

namespace CompetitionStopwatch
{
    public static class Extensions
    {
        public static String FormatToNiceTime(this TimeSpan timeSpan)
        {
            var secs = Math.Round(timeSpan.TotalMilliseconds/1000, 2);
            // Example: 83.456 s rounds to 83.46 and prints "83.46". Where the culture uses a
            // decimal comma, the comma becomes a colon, giving "83:46".
            return String.Format("{0:00.00}", secs).Replace(",", ":");
        }

        public static void Log(this Exception e)
        {
            var filename = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                            "CompetitionStopwatchLog", "Errors.log");
            var dirname = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                    "CompetitionStopwatchLog");
            // The folder is created first because AppendAllText creates a missing file but not a
            // missing folder.
            if(!Directory.Exists(dirname))
            {
                Directory.CreateDirectory(dirname);
            }

            File.AppendAllText(filename, DateTime.Now + ": " + e + Environment.NewLine);
        }

    }
}
