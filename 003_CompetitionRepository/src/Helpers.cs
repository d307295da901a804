/*
 * Opens a repository on a folder under the user's application data directory, and adds a
 * null-check extension used by the insert methods.
 */
using System;
using LoungeRepo.Core;
using System.IO;

namespace CompetitionRepository
{
    public static class Helpers
    {
        public static LoungeRepository GetCompetitionRepository()
        {
            var folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CompetitionStopwatchData");
            // The folder is created on first use, and each call returns a new repository instance
            // on it.
            if (!Directory.Exists(folder)) Directory.CreateDirectory(folder);

            return new LoungeRepository(folder);
        }

        internal static bool IsNotNull(this object value)
        {
            return value != null;
        }
    }
}
