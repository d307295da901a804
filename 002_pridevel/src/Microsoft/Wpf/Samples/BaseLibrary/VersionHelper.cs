/*
 * Reports the Windows version from Environment.OSVersion. A major version of 6 or higher counts as
 * at least Vista, and 6.1 or later, or any major version above 6, counts as Windows 7 or higher.
 */
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Interop;

namespace Microsoft.Wpf.Samples.BaseLibrary
{
    public class VersionHelper
    {
        public static bool IsAtLeastVista
        {
            get {
                // For example, 5.1 returns false and writes a debug line.
                if (Environment.OSVersion.Version.Major < 6) {
                    Debug.WriteLine("How about trying this on Vista?");
                    return false;
                }
                return true;
            }
        }

        public static bool IsWindows7orHigher
        {
            get
            {
                // For example, 6.0 gives false, while 6.1 and 10.0 give true.
                if ((Environment.OSVersion.Version.Major == 6 && Environment.OSVersion.Version.Minor >= 1) || //windows 7
                    (Environment.OSVersion.Version.Major > 6)) //treat all versions higher than 7 as 7
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }
    }
}
