// Stand-in for the Windows API Code Pack's taskbar support, which no registry here serves. It
// hands on to the framework's own taskbar classes: the user tasks go to the application's
// System.Windows.Shell.JumpList, the progress to the main window's TaskbarItemInfo.
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Shell;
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
        /// Hands the tasks to the running application's jump list, which applies it: a link is a
        /// task, a separator a task without a title.
        /// </summary>
        public void Refresh()
        {
            var jumpList = new System.Windows.Shell.JumpList();
            foreach (var task in userTasks)
            {
                var link = task as JumpListLink;
                var jumpTask = new JumpTask();
                if (link != null)
                {
                    jumpTask.ApplicationPath = link.Path;
                    jumpTask.Title = link.Title;
                    jumpTask.Arguments = link.Arguments;
                    if (link.IconReference != null)
                    {
                        jumpTask.IconResourcePath = link.IconReference.ModuleName;
                        jumpTask.IconResourceIndex = link.IconReference.ResourceId;
                    }
                }
                jumpList.JumpItems.Add(jumpTask);
            }
            System.Windows.Shell.JumpList.SetJumpList(Application.Current, jumpList);
        }
    }

    public enum TaskbarProgressBarState
    {
        NoProgress,
        Indeterminate,
        Error
    }

    public class TaskbarManager
    {
        private static readonly TaskbarManager instance = new TaskbarManager();

        public static TaskbarManager Instance
        {
            get { return instance; }
        }

        public void SetProgressState(TaskbarProgressBarState state)
        {
            OnMainWindow(info => info.ProgressState = state == TaskbarProgressBarState.NoProgress
                ? TaskbarItemProgressState.None
                : (TaskbarItemProgressState)Enum.Parse(typeof(TaskbarItemProgressState), state.ToString()));
        }

        public void SetProgressValue(int currentValue, int maximumValue)
        {
            OnMainWindow(info => info.ProgressValue = (double)currentValue / maximumValue);
        }

        /// <summary>
        /// Sets the main window's taskbar item, made when it has none, on the window's thread.
        /// </summary>
        private static void OnMainWindow(Action<TaskbarItemInfo> set)
        {
            Application.Current.Dispatcher.Invoke(() =>
            {
                var window = Application.Current.MainWindow;
                if (window.TaskbarItemInfo == null)
                    window.TaskbarItemInfo = new TaskbarItemInfo();
                set(window.TaskbarItemInfo);
            });
        }
    }
}
