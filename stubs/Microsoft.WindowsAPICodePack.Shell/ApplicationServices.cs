// Stand-in for the Windows API Code Pack's power management, which no registry here serves. It
// hands on to the framework: the power status of System.Windows.Forms, the changes that
// Microsoft.Win32.SystemEvents reports. Mono has no power status: there it is always on mains.
using System;
using System.Windows.Forms;
using Microsoft.Win32;

namespace Microsoft.WindowsAPICodePack.ApplicationServices
{
    public enum PowerSource
    {
        AC,
        Battery
    }

    public static class PowerManager
    {
        private static readonly bool hasPowerStatus = Environment.OSVersion.Platform == PlatformID.Win32NT;

        static PowerManager()
        {
            SystemEvents.PowerModeChanged += (s, e) =>
            {
                if (e.Mode != PowerModes.StatusChange)
                    return;
                if (PowerSourceChanged != null)
                    PowerSourceChanged(null, EventArgs.Empty);
                if (BatteryLifePercentChanged != null)
                    BatteryLifePercentChanged(null, EventArgs.Empty);
            };
        }

        public static event EventHandler PowerSourceChanged;
        public static event EventHandler BatteryLifePercentChanged;

        public static PowerSource PowerSource
        {
            get
            {
                return hasPowerStatus && SystemInformation.PowerStatus.PowerLineStatus == PowerLineStatus.Offline
                    ? PowerSource.Battery : PowerSource.AC;
            }
        }

        public static int BatteryLifePercent
        {
            get { return hasPowerStatus ? (int)Math.Round(SystemInformation.PowerStatus.BatteryLifePercent * 100) : 100; }
        }
    }
}
