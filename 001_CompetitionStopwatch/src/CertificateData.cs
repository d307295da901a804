/*
 * Holds one team's placing and finishing time with the competition's name, location and date, all
 * as text except the integer position.
 */
namespace CompetitionStopwatch
{
    public class CertificateData
    {
        public int Position { get; set; }
        public string TeamName { get; set; }
        public string Time { get; set;}

        public string CompetitonName { get; set; }
        public string CompetitonLocation { get; set; }

        public string CompetitonDate { get; set; }
            
    }
}
