namespace Peldedor.Calcara.Threading.Tasks {
	using System;
	using System.Collections.Generic;

	/// <summary>
	///  A managed collection containing instances of Task for execution.
	/// </summary>
	public class TaskExecution : IDisposable {
		/// <summary>
		///  The asynchronous result of the task.
		/// </summary>
		private bool _asyncResultByTask;

		/// <summary>
		///  Timeout in milliseconds.
		/// </summary>
		private double _msecsTimeout;

		/// <summary>
		///  Task.
		/// </summary>
		private Task _task;

		/// <summary>
		///  Priority.
		/// </summary>
		private TASK_PRIORITY _priority;

		/// <summary>
		///  Disposed.
		/// </summary>
		private bool _disposed;

		/// <summary>
		///  List of TaskAsyncResult
		/// </summary>
		private List<TaskAsyncResult> _tarList = new List<TaskAsyncResult>();


		///////////////////////////////////////////////////////////////////////
		#region constructor

		/// <summary>
		///  Default constructor.
		/// </summary>
		/// <param name="task">Task to enqueue.</param>
		/// <param name="priority">Priority of the task. High priorities are executed first.</param>
		/// <param name="msecsTimeout">Milliseconds until a task times out. 0 = no timeout.</param>
		/// <param name="asyncResultByTask">Indicates whether the AsyncResult property will return the Task's AsyncrResult. False = AsyncResult is always a new one.</param>
		public TaskExecution(
			Task task, 
			TASK_PRIORITY priority, 
			double msecsTimeout,
			bool asyncResultByTask) {

			_task = task;
			_priority = priority;
			_msecsTimeout = msecsTimeout;
			_asyncResultByTask = asyncResultByTask;
		}

		#endregion constructor


		///////////////////////////////////////////////////////////////////////
		#region properties

		/// <summary>
		///  The asynchronous result
		/// </summary>
		public TaskAsyncResult AsyncResult {
			get {
				// When the flag is set, every caller shares the task's own result object.
				// Otherwise each read hands out a new result, which Complete later finishes.
				if (_asyncResultByTask) {
					return _task.AsyncResult;
				}
				return this.GetNewAsyncResult;
			}
		}


		/// <summary>
		///  Gets a new instance of and asynchronous result object.
		/// </summary>
		private TaskAsyncResult GetNewAsyncResult {
			get {
				/*
					We have a specific task instance that 
					we do not want to execute again.
				 */
				TaskAsyncResult newTar;

				// The lock guards the list while a new result is registered.
				lock (_tarList) {
					if (_task.Executed) {
						return _task.AsyncResult;
					}

					newTar = new TaskAsyncResult();
					_tarList.Add(newTar);

					return newTar;
				}
			}
		}


		/// <summary>
		///  Timeout in milliseconds
		/// </summary>
		public double MsecsTimeout {
			get { return _msecsTimeout; }
		}


		/// <summary>
		///  Task.
		/// </summary>
		public Task Task {
			get { return _task; }
		}


		/// <summary>
		///  Priority.
		/// </summary>
		public TASK_PRIORITY Priority {
			get { return _priority; }
		}

		#endregion properties


		///////////////////////////////////////////////////////////////////////
		#region public methods

		/// <summary>
		///  Complete.
		/// </summary>
		/// <param name="completedSynchronously">Indicates whether the job was executed synchronously.</param>
		public void Complete(bool completedSynchronously) {
			// Every result handed out before this call gets the same success flag and exception
			// from the task's command. Null entries are skipped.
			lock (_tarList) {
				foreach (var tar in _tarList) {
					if (tar != null) {
						tar.Complete(
							completedSynchronously,
							_task.Command.Success, 
							_task.Command.Exception
						);
					}
				}
			}
		}

		#endregion public methods


		///////////////////////////////////////////////////////////////////////
		#region Dispose

		/// <summary>
		///  Dispose method from IDisposable.
		/// </summary>
		public void Dispose() {
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}


		/// <summary>
		///  Implementing the specific dispose.
		/// </summary>
		/// <param name="disposing">If equals to true, it should be called from the IDispose.Dispose method.</param>
		protected virtual void Dispose(bool disposing) {
			if (!_disposed) {
				if (disposing) {
					try {
						if (_tarList != null) {
							_tarList.Clear();
						}
						if (_task != null) {
							_task.Dispose();
						}
					} catch {
						// no throw in dispose 
					} finally {
						// Fields are cleared even if clearing or disposing throws, so a second
						// Dispose has nothing left to release.
						_tarList = null;
						_task = null;
					}
				}
			}

			// This is set outside the disposing branch, so a finalizer run also marks the instance
			// disposed.
			_disposed = true;
		}


		/// <summary>
		///  Destructor/finalizer.
		/// </summary>
		~TaskExecution() {
			Dispose(false);
		}

		#endregion Dispose
	}
}
