using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Threading;
using Peldedor.Galvalia.NetTrace;
using Peldedor.Calcara.Events;
using Peldedor.Calcara.Threading.Timers;

namespace Peldedor.Calcara.Threading.Tasks
{
    /// <summary>
    /// Wraps one TaskCommand as a job that can run only once per instance: _started is set by the
    /// first run and never cleared, so any later run throws InvalidOperationException.
    /// </summary>
    public class Task : IDisposable
    {
        #region events
        public event d_TaskProgress Progress
        {
            // Synchronized on an instance accessor locks on this, so concurrent subscribe and
            // unsubscribe calls do not lose handlers.
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            add { doProgress += value; }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            remove { doProgress -= value; }
        }

        public event d_TaskComplete Complete
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            add { doComplete += value; }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            remove { doComplete -= value; }
        }
        #endregion

        #region private variables
        private Guid _id = Guid.NewGuid();
        private TaskCommand _cmd = null;
        private TimerTimeout _tmr = new TimerTimeout();
        private ManualResetEvent _taskIsExecuted;
        private bool _started = false;
        private List<TaskAsyncResult> _tarList = new List<TaskAsyncResult>();
        private object _thisLock = new object();

        //events
        private d_TaskProgress doProgress;
        private d_TaskComplete doComplete;
        #endregion
        #region constructor
        public Task()
        {
            _taskIsExecuted = new ManualResetEvent(false);
        }
        #endregion
        #region read only properties
        /// <summary>
        /// Gets the id of the task’s
        /// </summary>
        public Guid ID
        {
            get { return _id; }
        }
        /// <summary>
        /// Gets a value indicating whether this task has started.
        /// </summary>
        public bool Started
        {
            get { return _started; }
        }
        /// <summary>
        /// Gets a value indicating whether this task has been executed.
        /// </summary>
        public bool Executed
        {
            // A zero wait only polls the event and never blocks.
            get { return _taskIsExecuted.WaitOne(0, false); }
        }
        /// <summary>
        /// Gets a value indicating whether the task has timed out.
        /// </summary>
        public bool Timeout
        {
            get { return _tmr.Timeout; }
        }
        #endregion
        #region properties
        /// <summary>
        /// Gets or sets a command for this task's
        /// </summary>
        public TaskCommand Command
        {
            get { return _cmd; }
            set
            {
                _cmd = value;
                // Re-raises the command's progress through this task's Progress event. The value
                // must not be null, because it is dereferenced here.
                _cmd.DoProgress += new d_TaskProgress(ProgressProc);
            }
        }
        #endregion
        #region methods
        /// <summary>
        /// Runs this instance and blocks until complete.
        /// </summary>
        public void RunSync()
        {
            RunSync(0);
        }
        /// <summary>
        /// Runs this instance and blocks until complete, of timeout.
        /// </summary>
        /// <param name="msecsTimeout">The msecs timeout.</param>
        public void RunSync(double msecsTimeout)
        {
            // Only the started check and reset are locked, so two concurrent runs cannot both
            // pass. The command then runs unlocked on the caller's thread.
            lock (_thisLock)
            {
                PrepareForRun(msecsTimeout);
            }
            ExecuteCmd();
        }

        /// <summary>
        /// Runs this instance async. Use TaskAsyncResult to track the complete event.
        /// </summary>
        public TaskAsyncResult RunAsync()
        {
            return RunAsync(0);
        }
        /// <summary>
        /// Runs this instance async. Use TaskAsyncResult to track the complate event.
        /// Use the IsCompleted flag or wait for the complete event to occur.
        /// </summary>
        /// <param name="msecsTimeout">The msecs timeout.</param>
        /// <returns></returns>
        public TaskAsyncResult RunAsync(double msecsTimeout)
        {
            lock (_thisLock)
            {
                // The result is registered before the work is queued, so it cannot miss the
                // completion.
                TaskAsyncResult tarReturn = PrepareForRun(msecsTimeout);
                _d_TaskExecuteCmd executeCmd = new _d_TaskExecuteCmd(ExecuteCmd);
                // Runs ExecuteCmd on a thread-pool thread. Completion is reported only through the
                // returned result and the Complete event.
                executeCmd.BeginInvoke(null, null);
                return tarReturn;
            }
        }
        /// <summary>
        /// Runs the async and optianally blocks until complete.
        /// </summary>
        /// <param name="msecsTimeout">The msecs timeout and/or the thread will block until return has completed.</param>
        /// <param name="wait">if set to <c>true</c> [wait].</param>
        public void RunAsyncInNewThread(double msecsTimeout, bool wait)
        {
            Thread t;
            lock (_thisLock)
            {
                PrepareForRun(msecsTimeout);
                // The thread is started while the lock is held. Its ExecuteCmd needs the same lock
                // to finish, so it cannot signal completion before this block exits.
                t = new Thread(new ThreadStart(ExecuteCmd));
                t.Start();
            }
            if (wait)
            {
                // Returns only after ExecuteCmd has fired Complete, completed the results and set
                // the executed event.
                t.Join();
            }
        }
        public static void WaitForComplete(TaskAsyncResult tar)
        {
            TaskAsyncResult.WaitForComplete(tar);
        }
        /// <summary>
        /// Gets the async result for this task. If the task is already compete, this readonly property returns a new task handle async result.
        /// Use the IsCompleted flag or wait for the complete event to occur.
        /// </summary>
        public TaskAsyncResult AsyncResult
        {
            get
            {
                lock (_thisLock)
                {
                    //if the task is already complete then return a completed handle.
                    if (_taskIsExecuted.WaitOne(0,false) || _cmd.Cancel.WaitOne(0,false))
                    {
                        TaskAsyncResult tarReturn = new TaskAsyncResult();
                        tarReturn.Complete(false, _cmd.Success, _cmd.Exception);
                        return tarReturn;
                    }
                    // Otherwise the result is completed when ExecuteCmd finishes.
                    return GetNewAsyncResult;
                }
            }
        }
        /// <summary>
        /// Gets a new async result and adds it to the list of results to complete.
        /// </summary>
        private TaskAsyncResult GetNewAsyncResult
        {
            get
            {
                lock (_thisLock)
                {
                    TaskAsyncResult tarReturn = new TaskAsyncResult();
                    _tarList.Add(tarReturn);
                    return tarReturn;
                }
            }
        }
        /// <summary>
        /// Prepares the task for running.
        /// </summary>
        private TaskAsyncResult PrepareForRun(double msecsTimeout)
        {
            if (_started)
            {
                throw new InvalidOperationException("Task Already running");
            }
            _started = true;
            // Clears any earlier signal, so Executed and Cancel wait for this run.
            _taskIsExecuted.Reset();
            _tmr.Interval = msecsTimeout;
            return GetNewAsyncResult;
        }
        /// <summary>
        /// Cancels compleation and return status. This function will block until the task is truly complete.
        /// </summary>
        /// <returns>Success status</returns>
        public bool Cancel()
        {
            return Cancel(-1);
        }
        /// <summary>
        /// Cancels the completetion and return status.
        /// </summary>
        /// <param name="millisecondsTimeout">The milliseconds to wait for the cancel signal to stop before returning regardless.</param>
        /// <returns></returns>
        public bool Cancel(int millisecondsTimeout)
        {
            try
            {
                //allow the command to know that we want it to cancel.
                _cmd.Cancel.Set();
                // A task that never started would never signal. Running it now lets ExecuteCmd see
                // Cancel already set, skip Execute and still fire completion.
                if (!_started)
                {
                    RunSync();
                }
                // -1 waits without limit. The result is false if the timeout passes before the run
                // finishes.
                return _taskIsExecuted.WaitOne(millisecondsTimeout, false);
            }
            catch
            {
                // Any exception, including a missing command or RunSync throwing because a run has
                // begun, is reported as true.
                return true;
            }
        }
        private delegate void _d_TaskExecuteCmd();
        #endregion
        #region Private Methods
        /// <summary>
        /// Executes the cmd.
        /// Fires events when complete.
        /// </summary>
        private void ExecuteCmd()
        {
            // The delegate is copied once, so handlers added or removed during the run do not
            // change who is notified.
            d_TaskComplete tcomplete = doComplete;
            Exception ex = null;
            bool success=false;
            try
            {
                _tmr.Start();
                if (_cmd != null)
                {
                    // A command cancelled before it starts is never executed. Its Exception and
                    // Success are still read, so the results receive the cancellation error.
                    if (!_cmd.Cancel.WaitOne(0, false))
                    {
                        _cmd.Execute();
                    }
                    ex = _cmd.Exception;
                    success = _cmd.Success;
                }
            }
            catch (Exception exc)
            {
                // Exceptions from Execute become the reported error, and success stays false.
                Tracer.Trace(t.TaskCommand, TraceLevel.Error, exc.Message);
                ex = exc;
            }
            finally
            {
                //MUST complete and then let people know. People often start up new tasks from this point in the code.
                if (tcomplete != null)
                {
                    // Handlers run outside _thisLock, before the async results complete, and while
                    // Executed is still false.
                    TaskEventArgs args = new TaskEventArgs(this);
                    InvocationHelper<d_TaskComplete>.Invoke(tcomplete, new object[] { args });
                }
                lock (_thisLock)
                {
                    //ok, lets let clients know of the completion with async results.
                    if (_tarList != null)
                    {
                        foreach (TaskAsyncResult tar in _tarList)
                        {
                            try
                            {
                                if(tar!=null)
                                {
                                    // A failing result must not stop the rest from completing.
                                    tar.Complete(false, success, ex);
                                }
                            }
                            catch { }
                        }
                    }
                    // Set last and under the lock, so Executed and Cancel report done only after
                    // every registered result has completed.
                    _taskIsExecuted.Set();
                }

            }
        }
        private void ProgressProc(TaskProgressEventArgs args)
        {
            d_TaskProgress tprogress = doProgress;
            if (tprogress != null)
            {
                InvocationHelper<d_TaskProgress>.Invoke(tprogress, new object[] { args });
            }
        }
 
        #endregion
        #region IDisposable Members
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
        protected virtual void Dispose(bool disposing)
        {
            if (!_disposed)
            {
                if (disposing)
                {
                    try
                    {
                        // Blocks until any run ends. A task that never started is run here with
                        // Cancel set, so Execute is skipped.
                        Cancel();
                        if (_cmd != null)
                        {
                            _cmd.Dispose();
                        }
                        if (_tarList != null)
                        {
                            _tarList.Clear();
                        }
                    }
                    catch { }
                    finally
                    {
                        // Fields are cleared even if cleanup throws, so the instance cannot be
                        // used after Dispose.
                        _cmd = null;
                        _tmr = null;
                        _tarList = null;
                        _taskIsExecuted = null;
                        _thisLock = null;
                    }
                }
            }
            // Also reached from the finalizer, which must not touch managed fields.
            _disposed = true;
        }

        private bool _disposed = false;
        ~Task()
        {
            Dispose(false);
        }
    }

}
