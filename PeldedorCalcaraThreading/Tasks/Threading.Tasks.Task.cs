/*
 * Defines three event-argument carriers for task notifications. One holds the Task involved, one
 * holds a progress description with a percent value and a low/high count pair, and one holds an
 * exception. Each sets its protected fields only in its constructor and exposes them through
 * read-only properties.
 */
#region Using directives

using System;

#endregion

namespace Peldedor.Calcara.Threading.Tasks
{
	public class TaskEventArgs : EventArgs
	{
		protected Task _task;

		public Task Task { get { return _task; } }

		public TaskEventArgs(Task task)
		{
			_task = task;
		}
	}

	public class TaskProgressEventArgs : EventArgs
	{
		protected string _description;
		protected long _percentComplete;
		/// <summary>
		/// The low and high counts are stored exactly as passed; nothing here checks their order or
		/// derives the percent from them.
		/// </summary>
		protected long _progressCountLow;
		protected long _progressCountHigh;

		public string Description { get { return _description; } }
		public long PercentComplete { get { return _percentComplete; } }
		public long ProgressCountLow { get { return _progressCountLow; } }
		public long ProgressCountHigh { get { return _progressCountHigh; } }

		public TaskProgressEventArgs(string description, long percentComplete, 
			long progressCountLow, long progressCountHigh)
		{
			_description = description;
			_percentComplete = percentComplete;
			_progressCountLow = progressCountLow;
			_progressCountHigh = progressCountHigh;
		}
	}

	public class TaskExceptionEventArgs : EventArgs
	{
		protected Exception exception;

		public Exception Exception { get { return exception; } }

		public TaskExceptionEventArgs(Exception e)
		{
			exception = e;
		}
	}

}
