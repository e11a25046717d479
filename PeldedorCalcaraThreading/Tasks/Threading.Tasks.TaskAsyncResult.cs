/*
 * Adds a success flag and an error to the base async result. It also defines a task whose command
 * forwards Execute to the task's own DoWork event and keeps the success flag that the handlers
 * report.
 */
#region Using directives

using System;

#endregion

namespace Peldedor.Calcara.Threading.Tasks
{
	public class TaskAsyncResult : AsyncResultWrapper
	{
		private bool _success;
		private Exception _error;

		public TaskAsyncResult() : base(null, null) { }

		/// <summary>
		/// The outcome is stored before Complete runs, so waiters and the callback already see it.
		/// The error goes into _error rather than the base exception, so WaitForComplete returns
		/// normally instead of rethrowing it.
		/// </summary>
		internal void Complete(bool completedSynchronously, bool success, Exception error)
		{
			_success = success;
			_error = error;
			Complete(completedSynchronously);
		}

		public Exception Error { get { return _error; } }

		public bool Success { get { return _success; } }

		public static void WaitForComplete(IAsyncResult result)
		{
			WaitForComplete<TaskAsyncResult>(result);
		}
	}

	public class EmbeddedCommandTask : Task
	{
		public class EmbeddedTaskCommand : TaskCommand
		{
			protected internal d_TaskDoWork DoWork;
			private bool _success = false;
			internal EmbeddedTaskCommand() { }
			public override void Execute() { DoWork(new TaskCommandEventArgs(this), ref _success); }
			public override bool Success { get { return _success; } }
		}

		public new event d_TaskDoWork DoWork;
		public EmbeddedCommandTask() : base()
		{
			EmbeddedTaskCommand c = new EmbeddedTaskCommand();
			c.DoWork += new d_TaskDoWork(DoWorkProc);
			this.Command = c;
		}

		private void DoWorkProc(TaskCommandEventArgs args, ref bool success)
		{
			if (DoWork != null)
				DoWork(args, ref success);
			else
				success = false;
		}
	}
}
