namespace Peldedor.Calcara.Threading.Tasks {
	using System;
	using System.Threading;
	using Peldedor.Galvalia.NetTrace;


	/// <summary>
	///  Task exception event. Could be used to notify the main application if 
	///  an exception has occurred in the worker thread.
	/// </summary>
	public delegate void d_TaskWorkException(object sender, TaskExceptionEventArgs workExceptionArgs);


	/// <summary>
	///  <para>
	///  This is a FIFO  which is maintained by user defined logic.</para>
	///  <para>After a task is instantiated it can be added to the worker queue. 
	///  </para>
	///  <para>
	///  Important: 
	///  Because of the internal FIFO queue the instance of the Task is 
	///  not being used until it is dequeued from the queue.
	///  </para>
	///  <para>
	///  Therefore in order to get proper asynchronous information use
	///  the AsyncResult from the enqueue method.
	///  </para>
	/// </summary>
	public class TaskProcessingQueue : IDisposable {
		/// <summary>
		///  Exception work event.
		/// </summary>
		public event d_TaskWorkException WorkException;



		/// <summary>
		///  The thread that does the work.
		/// </summary>
		private Thread _processThread;

		/// <summary>
		///  Working is signaled when work is available.
		/// </summary>
		private EventWaitHandle _waitProcess;

		/// <summary>
		///  Whether the working thread should stop.
		/// </summary>
		private ManualResetEvent _stopProcess;

		/// <summary>
		///  Indicates whether the work thread has stopped.
		/// </summary>
		private ManualResetEvent _processIsStopped;
		
		/// <summary>
		///  Working.
		/// </summary>
		private bool _working;

		/// <summary>
		///  Work queue.
		/// </summary>
		private TaskQueue _workQueue;

		/// <summary>
		///  Active task execution.
		/// </summary>
		private TaskExecution _activeTaskExecution;

		/// <summary>
		///  Disposed.
		/// </summary>
		private bool _disposed;



		///////////////////////////////////////////////////////////////////////
		#region constructor

		/// <summary>
		///  Default constructor.
		/// </summary>
		public TaskProcessingQueue() {
			_workQueue = new TaskQueue();
			_waitProcess = new EventWaitHandle(false, EventResetMode.AutoReset);
			_stopProcess = new ManualResetEvent(false);
			// This starts signaled because no worker is running yet. Run resets it, and the worker
			// sets it on exit, which is what Dispose waits for.
			_processIsStopped = new ManualResetEvent(true);

			// Run replaces this thread with a new one before starting it.
			_processThread = new Thread(new ThreadStart(ProcessQueueWork));
		}

		#endregion constructor


		///////////////////////////////////////////////////////////////////////
		#region thread functions
		///////////////////////////////////////////////////////////////////////

		#region public methods

		/// <summary>
		///  Add a job to the work queue.
		/// </summary>
		/// <param name="task">Task to be executed.</param>
		public TaskAsyncResult EnqueueTask(Task task) {
			return EnqueueTask(task, TASK_PRIORITY.TASK_PRIORITY_NORMAL, 0);
		}

		
		/// <summary>
		///  Add a job to the work queue.
		/// </summary>
		/// <param name="task">Task to be executed.</param>
		/// <param name="priority">Task's priority in queue.</param>
		/// <param name="msecsTimeout">Timeout in milliseconds. 0 = no timeout.</param>
		public TaskAsyncResult EnqueueTask(Task task, TASK_PRIORITY priority, double msecsTimeout) {
			TaskExecution te = new TaskExecution(
				task,
				priority,
				msecsTimeout,
				false
			);

			TaskAsyncResult tar = _workQueue.Enqueue(te);
			// The auto-reset signal wakes the worker once, and the worker then drains the whole
			// queue. Several enqueues before it wakes cost only one pass.
			_waitProcess.Set();

			return tar;
		}


		/// <summary>
		///  Get the number of tasks in queue.
		/// </summary>
		/// <returns>Number of queued tasks including the active one.</returns>
		public int Count() {
			// This adds one while a job is running. For example, 2 waiting and 1 running reports
			// 3.
			return _workQueue.Count + (_activeTaskExecution == null ? 0 : 1);
		}


		/// <summary>
		///  Start working queue thread.
		/// </summary>
		public void Run() {
			/*
				if it is already running or it is processing Reset pause
			 */
			if(_working) {
				// The worker is still looping, so clearing the stop request keeps it running
				// instead of starting a second thread.
				_stopProcess.Reset();
				Tracer.Trace(t.TaskProcessingQueue, "Run - return because already running");
				return;
			}

			_stopProcess.Reset();
			_processIsStopped.Reset();
			_working = true;

			// A thread cannot be started twice, so each Run needs a new one.
			_processThread = new Thread(new ThreadStart(ProcessQueueWork));
			_processThread.Start();
		}


		/// <summary>
		///  Pause processing queue. 
		/// </summary>
		public void Pause(bool abortCurrentTask) {
			// Stop is set before the wake-up so the woken worker sees it and leaves the loop.
			// Queued jobs stay queued and resume after Run.
			_stopProcess.Set();
			_waitProcess.Set();

			// Only this path cancels the running job. Without it, the current job runs to its end
			// before the worker stops.
			if (abortCurrentTask) {
				if (_activeTaskExecution != null) {
					_activeTaskExecution.Task.Cancel();
				}
			}
		}


		/// <summary>
		///  Stop the process queue thread.
		/// </summary>
		public void Stop() {
			_stopProcess.Set();
			_waitProcess.Set();
		}

		#endregion public methods


		///////////////////////////////////////////////////////////////////////
		#region thread working method
		
		/// <summary>
		///  Work queue thread.
		/// </summary>
		protected void ProcessQueueWork() {

			Tracer.Trace(t.TaskProcessingQueue, "Start Working");

			// This keeps any thread other than the current worker from entering the loop.
			if (_processThread != Thread.CurrentThread) {
				return;
			}

			// A wait of 0 polls the stop signal without blocking.
			while (!_stopProcess.WaitOne(0, false)) {

				_waitProcess.WaitOne();

				// This is checked again after waking, because Pause and Stop also set the wake
				// signal.
				if (_stopProcess.WaitOne(0, false)) {
					break;
				}

				bool bWork;

				// The loop drains queued jobs one per pass. When stop is set it exits between jobs
				// and leaves the rest queued.
				do {
					// The count check and the dequeue run under one lock, so both see the same
					// queue.
					lock (_workQueue) {
						_activeTaskExecution = null;
						bWork = false;

						if (_workQueue.Count > 0) {
							_activeTaskExecution = _workQueue.Dequeue();
							bWork = true;
						}
					}

					if (bWork) {
						try {
							_activeTaskExecution.Task.RunSync();
						}
						catch (Exception ex) {
							OnWorkException(new TaskExceptionEventArgs(ex));
						}
						finally {
							// This runs whether RunSync succeeded or threw, so every handed-out
							// result gets completed. False marks it as not completed
							// synchronously.
							_activeTaskExecution.Complete(false);
						}
					}
				} while (bWork && !_stopProcess.WaitOne(0, false));
			} // end of working loop

			Tracer.Trace(t.TaskProcessingQueue, "Stop Working");

			if (_stopProcess != null) {
				// This leaves the stop request cleared for the next Run.
				_stopProcess.Reset();
			}

			// This is cleared before signalling stopped, so anyone released by that signal sees no
			// running worker.
			_working = false;
			if (_processIsStopped != null) {
				_processIsStopped.Set();
			}

		} // </Work>


		/// <summary>
		///  Calls the exception work event.
		/// </summary>
		/// <param name="workExceptionArgs">TaskExceptionEventArgs.</param>
		protected virtual void OnWorkException(TaskExceptionEventArgs workExceptionArgs) {
			// With no handler attached, exceptions caught from jobs are dropped.
			if(WorkException != null) {
				WorkException(this, workExceptionArgs);
			}
		}


		/// <summary>
		///  Working thread.
		/// </summary>
		public bool Running { 
			get { return _working; } 
		}


		/// <summary>
		///  Active Task. 
		/// </summary>
		public Task ActiveTask {
			get {
				if (_activeTaskExecution != null) {
					return _activeTaskExecution.Task;
				}
				
				return null;
			}
		}

		#endregion working public methods
		#endregion thread functions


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
						// stop the pump
						Pause(true);

						// wait until stopped
						if (_processIsStopped != null) {
							// A wait of -1 has no timeout and blocks until the worker exits. It
							// returns at once if the worker never started, because the event
							// begins signaled.
							while (!_processIsStopped.WaitOne(-1, false)) {
								// wait ... 
							}
						}

						// Dispose/cleap the queue
						if (_workQueue != null) {
							_workQueue.Dispose();
						}

						// The active execution has already left the queue, so disposing the queue
						// does not reach it.
						if (_activeTaskExecution != null) {
							_activeTaskExecution.Dispose();
						}
					} catch {
						// no throw in dispose 
					} finally {
						_processIsStopped = null;
						_waitProcess = null;
						_stopProcess = null;
						_processIsStopped = null;
						_workQueue = null;
						_activeTaskExecution = null;
					}
				}
			}

			_disposed = true;
		}


		/// <summary>
		///  Destructor/finalizer.
		/// </summary>
		~TaskProcessingQueue() {
			Dispose(false);
		}

		#endregion Dispose
	}
}
