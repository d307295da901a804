using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;

namespace pridevel.Projects.Maps.Win7_Speech.Code
{
    /// <summary>
    /// Pans the map by reading the centre from the page script and writing back a shifted centre.
    /// </summary>
    public static class Navigation
    {
        public static void NavLeft(ref WebBrowser _browser)
        {
            Double lat = 0;
            Double lon = 0;

            //get actual location
            String strLocation = _browser.InvokeScript("getCenter").ToString();
            // getCenter is expected to return text like "[Location 48.1, 11.6]": the latitude,
            // then the longitude. Fewer than two values throws
            // IndexOutOfRangeException.
            String[] array = strLocation.Replace("[", "").Replace("]", "").Replace("Location ", "").Split(',');
            // Invariant culture is required so a "." decimal parses the same on machines whose
            // locale uses ",".
            lat = Convert.ToDouble(array[0], CultureInfo.InvariantCulture);
            lon = Convert.ToDouble(array[1], CultureInfo.InvariantCulture);
            //get the actual zoom value
            Int32 intZoom = Convert.ToInt32(_browser.InvokeScript("GetZoom"));

            // Larger zoom numbers show more detail, so the step shrinks: zoom 3 moves 40, zoom 7
            // moves 10, zoom 10 moves 2, zoom 15 moves 0.5. A negative zoom keeps the default of
            // 2.
            Double _offset = 2;
            if (intZoom >= 0 && intZoom <= 4)
                //set offset
                _offset = 40;
            if (intZoom >= 5 && intZoom <= 8)
                //set offset
                _offset = 10;
            if (intZoom >= 9 && intZoom <= 12)
                //set offset
                _offset = 2;
            if (intZoom >= 13)
                //set offset
                _offset = 0.5;

            // Left subtracts the offset from the longitude and Right adds it; Up and Down
            // change the latitude instead.
            _browser.InvokeScript("SetPosition", new object[] { lat, lon - _offset });
        }

        public static void NavRight(ref WebBrowser _browser)
        {
            Double lat = 0;
            Double lon = 0;

            //get actual location
            String strLocation = _browser.InvokeScript("getCenter").ToString();
            String[] array = strLocation.Replace("[", "").Replace("]", "").Replace("Location ", "").Split(',');
            lat = Convert.ToDouble(array[0], CultureInfo.InvariantCulture);
            lon = Convert.ToDouble(array[1], CultureInfo.InvariantCulture);
            //get the actual zoom value
            Int32 intZoom = Convert.ToInt32(_browser.InvokeScript("GetZoom"));

            Double _offset = 2;
            if (intZoom >= 0 && intZoom <= 4)
                //set offset
                _offset = 40;
            if (intZoom >= 5 && intZoom <= 8)
                //set offset
                _offset = 10;
            if (intZoom >= 9 && intZoom <= 12)
                //set offset
                _offset = 2;
            if (intZoom >= 13)
                //set offset
                _offset = 0.5;

            _browser.InvokeScript("SetPosition", new object[] { lat, lon + _offset });
        }

        public static void NavDown(ref WebBrowser _browser)
        {
            Double lat = 0;
            Double lon = 0;

            //get actual location
            String strLocation = _browser.InvokeScript("getCenter").ToString();
            String[] array = strLocation.Replace("[", "").Replace("]", "").Replace("Location ", "").Split(',');
            lat = Convert.ToDouble(array[0], CultureInfo.InvariantCulture);
            lon = Convert.ToDouble(array[1], CultureInfo.InvariantCulture);
            //get the actual zoom value
            Int32 intZoom = Convert.ToInt32(_browser.InvokeScript("GetZoom"));

            // Vertical panning uses a fixed step of 2 at every zoom; the zoom read above is not
            // used here.
            Double _offset = 2;
            _browser.InvokeScript("SetPosition", new object[] { lat - _offset, lon });
        }

        public static void NavUp(ref WebBrowser _browser)
        {
            Double lat = 0;
            Double lon = 0;

            //get actual location
            String strLocation = _browser.InvokeScript("getCenter").ToString();
            String[] array = strLocation.Replace("[", "").Replace("]", "").Replace("Location ", "").Split(',');
            lat = Convert.ToDouble(array[0], CultureInfo.InvariantCulture);
            lon = Convert.ToDouble(array[1], CultureInfo.InvariantCulture);
            //get the actual zoom value
            Int32 intZoom = Convert.ToInt32(_browser.InvokeScript("GetZoom"));

            Double _offset = 2;
            _browser.InvokeScript("SetPosition", new object[] { lat + _offset, lon });
        }
    }
}
