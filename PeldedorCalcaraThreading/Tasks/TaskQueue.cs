namespace Peldedor.Calcara.Threading.Tasks {
	using System;
	using System.Collections.Generic;


	/// <summary>
	///  Thread safe queue of task executions.
	/// </summary>
	public class TaskQueue : IDisposable {
		/// <summary>
		///  List of task executions.
		/// </summary>
		private List<TaskExecution> _taskList;

		/// <summary>
		///  Disposed.
		/// </summary>
		private bool _disposed;


		///////////////////////////////////////////////////////////////////////
		#region constructor

		/// <summary>
		///  Default constructor.
		/// </summary>
		public TaskQueue() {
			_taskList = new List<TaskExecution>();
		}

		#endregion constructor


		///////////////////////////////////////////////////////////////////////
		#region queue/dequeue

		/// <summary>
		///  Enqueue.
		/// </summary>
		/// <param name="te">TaskExecution.</param>
		public TaskAsyncResult Enqueue(TaskExecution te) {
			lock (_taskList) {
				// High-priority entries go to the front, so the newest high-priority entry runs
				// first, while normal entries keep FIFO order. For example, enqueueing N1, H1, H2
				// gives the order H2, H1, N1.
				if (te.Priority == TASK_PRIORITY.TASK_PRIORITY_HIGH) {
					_taskList.Insert(0, te);
				} else {
					_taskList.Add(te);
				}
			}

			// This is read after the lock is released. For non-shared results, each read creates
			// and registers a new result object.
			return te.AsyncResult;
		}


		/// <summary>
		///  Dequeue.
		/// </summary>
		/// <returns>TaskExection</returns>
		public TaskExecution Dequeue() {
			TaskExecution te;

			lock (_taskList) {
				// An empty queue returns null rather than throwing, so callers must check for
				// null.
				if (_taskList.Count > 0) {
					te = _taskList[0];
					// Remove drops the first matching entry, which is the one at index 0 here.
					_taskList.Remove(te);

					return te;
				}

				return null;
			}
		} // </queue & dequeue>

		#endregion queue/dequeue


		///////////////////////////////////////////////////////////////////////
		#region acces

		/// <summary>
		///  Returns an item in the queue, specified by the index.
		/// </summary>
		/// <param name="index">Index of queue item.</param>
		/// <returns>TaskExecution</returns>
		public TaskExecution Item(int index) {
			TaskExecution te;

			lock (_taskList) {
				// An index outside the list throws ArgumentOutOfRangeException from the list.
				te = _taskList[index];
			}

			return te;
		}


		/// <summary>
		///  Whether a TaskExecution instance is added to the queueu.
		/// </summary>
		/// <param name="te">TaskExecution.</param>
		/// <returns>bool</returns>
		public bool Contains(TaskExecution te) {
			bool bRes;

			lock (_taskList) {
				bRes = _taskList.Contains(te);
			}

			return bRes;
		}


		/// <summary>
		///  Remove the specified task execution.
		/// </summary>
		/// <param name="te">TaskExecution.</param>
		public void Remove(TaskExecution te) {
			lock (_taskList) {
				_taskList.Remove(te);
			}
		}


		/// <summary>
		///  Remove a the task execution with the specified task.
		/// </summary>
		/// <param name="task">Task.</param>
		public void Remove(Task task) {
			lock (_taskList) {
				foreach (var te in _taskList) {
					// Only the first execution holding this task is removed. The break also ends
					// enumeration, which would otherwise throw once the list has changed.
					if (te.Task == task) {
						_taskList.Remove(te);
						break;
					}
				}
			}
		}

		#endregion acces


		///////////////////////////////////////////////////////////////////////
		#region properties
		
		/// <summary>
		///  Returns the number of tasks in queue.
		/// </summary>
		public int Count {
			get {
				int count;
				lock (_taskList) {
					count = _taskList.Count;
				}

				return count;
			}
		}

		#endregion properties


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
						if (_taskList != null) {
							// Each queued execution is disposed together with its task before the
							// list is dropped.
							foreach (TaskExecution te in _taskList) {
								te.Dispose();
							}
							_taskList.Clear();
						}
					} catch {
						// no throw in dispose 
					} finally {
						_taskList = null;
					}
				}
			}

			_disposed = true;
		}


		/// <summary>
		///  Destructor/finalizer.
		/// </summary>
		~TaskQueue() {
			Dispose(false);
		}

		#endregion Dispose
	}
}
