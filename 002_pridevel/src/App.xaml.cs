using System.Windows;

namespace pridevel.Projects.Maps.Win7_Speech
{
    public partial class App : Application
    {
    }
}
