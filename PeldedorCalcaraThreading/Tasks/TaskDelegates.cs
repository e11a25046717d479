using System;

namespace Peldedor.Calcara.Threading.Tasks
{
	/// <summary>
	/// Queue order: TaskQueue puts TASK_PRIORITY_HIGH entries in front of the others.
	/// </summary>
	public enum TASK_PRIORITY
	{
		TASK_PRIORITY_NORMAL = 0,
		TASK_PRIORITY_HIGH = 1
	}

	public delegate void d_TaskProgress(TaskProgressEventArgs args);

	public delegate void d_TaskComplete(TaskEventArgs args);

	/// <summary>
	/// The handler reports the result through success.
	/// </summary>
	public delegate void d_TaskDoWork(TaskCommandEventArgs args, ref bool success);

	/// <summary>
	/// Carries the command being executed.
	/// </summary>
	public class TaskCommandEventArgs : EventArgs
	{
		private readonly TaskCommand _command;

		public TaskCommandEventArgs(TaskCommand command)
		{
			_command = command;
		}

		public TaskCommand Command { get { return _command; } }
	}
}
