using System;

namespace pridevel.Projects.Maps.Win7_Speech.Code
{
    /// <summary>
    /// The positions of a route planning: the one just recognized, and the start and the stop.
    /// </summary>
    public class MapRoutePositionEventArgs : EventArgs
    {
        public string CurrentPosition { get; set; }
        public string StartPosition { get; set; }
        public string StopPosition { get; set; }
    }
}
