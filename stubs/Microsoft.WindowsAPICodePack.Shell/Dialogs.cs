// Stand-in for the Windows API Code Pack's task dialog, which no registry here serves: it shows
// its texts in a plain message box.
using System.Windows;

namespace Microsoft.WindowsAPICodePack.Dialogs
{
    public enum TaskDialogStandardIcon
    {
        None,
        Error
    }

    public enum TaskDialogStandardButtons
    {
        Ok
    }

    public class TaskDialog
    {
        public TaskDialogStandardIcon Icon { get; set; }
        public string Caption { get; set; }
        public string InstructionText { get; set; }
        public string Text { get; set; }
        public string DetailsCollapsedLabel { get; set; }
        public string DetailsExpandedLabel { get; set; }
        public string DetailsExpandedText { get; set; }
        public TaskDialogStandardButtons StandardButtons { get; set; }

        public void Show()
        {
            MessageBox.Show(InstructionText + "\n\n" + Text + "\n\n" + DetailsExpandedLabel + ":\n" + DetailsExpandedText, Caption,
                            MessageBoxButton.OK, Icon == TaskDialogStandardIcon.Error ? MessageBoxImage.Error : MessageBoxImage.None);
        }
    }
}
