// Stand-in for the Windows API Code Pack's power management, which no registry here serves. The
// power supply is the host: this machine is always on mains power.
using System;

namespace Microsoft.WindowsAPICodePack.ApplicationServices
{
    public enum PowerSource
    {
        AC,
        Battery,
        Ups
    }

    public static class PowerManager
    {
        public static event EventHandler PowerSourceChanged;
        public static event EventHandler BatteryLifePercentChanged;

        public static PowerSource PowerSource
        {
            get { return PowerSource.AC; }
        }

        public static int BatteryLifePercent
        {
            get { return 100; }
        }
    }
}
