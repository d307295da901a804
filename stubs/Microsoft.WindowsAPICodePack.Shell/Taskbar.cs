// Stand-in for the Windows API Code Pack's taskbar support, which no registry here serves. The
// taskbar is the host: the jump list and the progress state are kept, not shown.
using System.Collections.Generic;
using Microsoft.WindowsAPICodePack.Shell;

namespace Microsoft.WindowsAPICodePack.Taskbar
{
    public abstract class JumpListTask
    {
    }

    public class JumpListLink : JumpListTask
    {
        public JumpListLink(string pathValue, string titleValue)
        {
            Path = pathValue;
            Title = titleValue;
        }

        internal string Path { get; private set; }
        internal string Title { get; private set; }
        public string Arguments { get; set; }
        public IconReference IconReference { get; set; }
    }

    public class JumpListSeparator : JumpListTask
    {
    }

    public class JumpList
    {
        private readonly List<JumpListTask> userTasks = new List<JumpListTask>();

        public static JumpList CreateJumpList()
        {
            return new JumpList();
        }

        public void AddUserTasks(params JumpListTask[] tasks)
        {
            userTasks.AddRange(tasks);
        }

        public void ClearAllUserTasks()
        {
            userTasks.Clear();
        }

        /// <summary>
        /// Hands the tasks to the taskbar, which this stand-in doesn't have.
        /// </summary>
        public void Refresh()
        {
        }
    }

    public enum TaskbarProgressBarState
    {
        NoProgress,
        Indeterminate,
        Normal,
        Error,
        Paused
    }

    public class TaskbarManager
    {
        private static readonly TaskbarManager instance = new TaskbarManager();

        public static TaskbarManager Instance
        {
            get { return instance; }
        }

        internal TaskbarProgressBarState ProgressState { get; private set; }
        internal int ProgressValue { get; private set; }
        internal int ProgressMaximum { get; private set; }

        public void SetProgressState(TaskbarProgressBarState state)
        {
            ProgressState = state;
        }

        public void SetProgressValue(int currentValue, int maximumValue)
        {
            ProgressValue = currentValue;
            ProgressMaximum = maximumValue;
        }
    }
}
