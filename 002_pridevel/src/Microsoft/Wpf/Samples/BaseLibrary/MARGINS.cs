using System.Runtime.InteropServices;
using System.Windows;

namespace Microsoft.Wpf.Samples.BaseLibrary
{
    /// <summary>
    /// The frame widths that DwmExtendFrameIntoClientArea extends the glass by, in its layout.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    struct MARGINS
    {
        public int cxLeftWidth;
        public int cxRightWidth;
        public int cyTopHeight;
        public int cyBottomHeight;

        public MARGINS(Thickness t)
        {
            cxLeftWidth = (int)t.Left;
            cxRightWidth = (int)t.Right;
            cyTopHeight = (int)t.Top;
            cyBottomHeight = (int)t.Bottom;
        }
    }
}
