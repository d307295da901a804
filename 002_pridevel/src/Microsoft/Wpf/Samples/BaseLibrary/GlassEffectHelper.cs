using System;
using System.Windows;
using System.Windows.Media;
using System.Runtime.InteropServices;
using System.Windows.Interop;

namespace Microsoft.Wpf.Samples.BaseLibrary
{
    /// <summary>
    /// This class encapsulates the code required to enable the
    /// Aero Glass effect on the specified WPF Window.
    /// </summary>
    public class GlassEffectHelper
    {
        /// <summary>
        /// PreserveSig false turns a failing HRESULT into a thrown exception instead of a return
        /// code.
        /// </summary>
        [DllImport("dwmapi.dll", PreserveSig = false)]
        static extern void DwmExtendFrameIntoClientArea(IntPtr hwnd, ref MARGINS margins);

        [DllImport("dwmapi.dll", PreserveSig = false)]
        static extern bool DwmIsCompositionEnabled();

        public static bool EnableGlassEffect(Window window)
        {
            // The window has no system frame (WindowStyle None), so a left-button drag anywhere on
            // it moves the window.
            window.MouseLeftButtonDown += (s, e) => { window.DragMove(); };
            return EnableGlassEffect(window, true);
        }

        /// <summary>
        /// Provides a method to enable the Aero Glass effect. IMPORTANT: This effect
        /// is only available if Windows Vista is running the the Aero theme.
        /// </summary>
        public static bool EnableGlassEffect(Window window, bool enabled)
        {
            // A margin of -1 on every side extends the glass over the whole client area.
            return EnableGlassEffect(window, enabled, new Thickness(-1));
        }

        public static bool EnableGlassEffect(Window window, bool enabled, Thickness margin)
        {
            //Before enabling Aero Glass, we must ensure that it is supported
            //on the running system. We can check this in unmanaged code with
            //the DwmIsCompositionEnabled function, or with the VersionHelper
            //class.
            if (!VersionHelper.IsAtLeastVista)
                return false;

            // DWM may be turned off even on Vista or later; extending the frame then has no
            // visible effect, so the method returns false.
            if (!DwmIsCompositionEnabled())
                return false;

            if (enabled)
            {
                // The handle exists only after the window is shown, which is why this is called
                // from Loaded.
                IntPtr hwnd = new WindowInteropHelper(window).Handle;

                //First, set the window's background color to transparent, we must do this because
                //wherever our form is rendered transparently, we wish to have no background color.
                window.Background = Brushes.Transparent;

                //And also need to set the CompositionTarget's background color to transparent... so
                //that if it resorts to software rendering, WPF still won't paint blue here!
                HwndSource.FromHwnd(hwnd).CompositionTarget.BackgroundColor = Colors.Transparent;

                MARGINS m = new MARGINS(margin);

                DwmExtendFrameIntoClientArea(hwnd, ref m);
            }
            else
            {
                window.Background = SystemColors.WindowBrush;
            }

            return true;
        }
    }
}
