/*
 * Wraps the Windows taskbar for the app, managing jump list entries and a progress indicator that
 * shows loading, error or nothing. Start must be called before any Notify method, because it
 * fetches the TaskbarManager they use.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using Microsoft.WindowsAPICodePack.Taskbar;
using Microsoft.WindowsAPICodePack.Shell;
namespace JustTweets.Service
{
	public class TaskbarService
	{
		TaskbarManager _windowsTaskbar;
		JumpList _jumpList;
		Window _window;
		public TaskbarService()
		{
		}

		public void Start(Window win)
		{

			_window = win;

			_windowsTaskbar = TaskbarManager.Instance;

		}
		/// <summary>
		/// Builds a new jump list on each call: a header link with the app icon, a separator, then
		/// one link per tuple with Item1 as the title and Item2 as the target; Refresh commits the
		/// list.
		/// </summary>
		public void SetJumplistValues(string header, string headerurl, IEnumerable<Tuple<string, string>> values)
		{
			_jumpList = JumpList.CreateJumpList();

			_jumpList.AddUserTasks(new JumpListLink(headerurl, " " + header) { IconReference = GetAppIcon() });

			_jumpList.AddUserTasks(new JumpListSeparator());

		
			foreach (var v in values)
			{
				
				_jumpList.AddUserTasks(new JumpListLink(v.Item2, " " + v.Item1));
			
			}
			
			_jumpList.Refresh();
		}
		private IconReference GetAppIcon()
		{
			return new IconReference(System.Reflection.Assembly.GetEntryAssembly().Location, 0);
		}
		public void NotifySuccess(bool success)
		{
			if (success) NotifyNormal(); else NotifyError();
		}

		public void NotifyLoading()
		{
		
			_windowsTaskbar.SetProgressState(TaskbarProgressBarState.Indeterminate);
		}
		private void NotifyError()
		{

			_windowsTaskbar.SetProgressState(TaskbarProgressBarState.Error);
			
			// Setting 100 of 100 makes the error state show as a full bar.
			_windowsTaskbar.SetProgressValue(100, 100);
			
		}
		private void NotifyNormal()
		{

			_windowsTaskbar.SetProgressState(TaskbarProgressBarState.NoProgress);
		}
		

	}
}
