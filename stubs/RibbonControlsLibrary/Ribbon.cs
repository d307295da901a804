// Stand-in for RibbonControlsLibrary, which no registry here serves: the controls that the XAML
// names, handed on to the Ribbon of the framework (System.Windows.Controls.Ribbon).
namespace Microsoft.Windows.Controls.Ribbon
{
    public class RibbonWindow : System.Windows.Controls.Ribbon.RibbonWindow { }
    public class Ribbon : System.Windows.Controls.Ribbon.Ribbon { }
    public class RibbonTab : System.Windows.Controls.Ribbon.RibbonTab { }
    public class RibbonGroup : System.Windows.Controls.Ribbon.RibbonGroup { }
    public class RibbonButton : System.Windows.Controls.Ribbon.RibbonButton { }
    public class RibbonSplitButton : System.Windows.Controls.Ribbon.RibbonSplitButton { }
    public class RibbonGallery : System.Windows.Controls.Ribbon.RibbonGallery { }
    public class RibbonGalleryCategory : System.Windows.Controls.Ribbon.RibbonGalleryCategory { }
    public class RibbonMenuItem : System.Windows.Controls.Ribbon.RibbonMenuItem { }
    public class RibbonCheckBox : System.Windows.Controls.Ribbon.RibbonCheckBox { }
    public class RibbonTextBox : System.Windows.Controls.Ribbon.RibbonTextBox { }
}
