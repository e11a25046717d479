/*
 * Base unit of work that a Task runs. Subclasses override Execute and Success and report progress
 * through DoProgress, which a Task wires to its own Progress event when the command is assigned to
 * it. The Cancel event is set by Task.Cancel, and Execute is skipped if it is already set.
 */
using System;
using System.Collections;
using System.Threading;

namespace Peldedor.Calcara.Threading.Tasks
{
    public class TaskCommand:IDisposable
    {
        private ManualResetEvent _cancel;
        private ArrayList _args;
        private ArrayList _rtnArgs;
        private Exception _ex;
        protected internal d_TaskProgress DoProgress;

        public virtual void Execute()
        {

        }
        public virtual void Progress(TaskProgressEventArgs args)
        {
            // Forwards to the handler that a Task attaches when this command is assigned to it.
            DoProgress(args);
        }
        public virtual bool Success
        {
            get
            {
                // Unless overridden, a Task running this command always reports failure.
                return false;
            }
        }
        public Exception Exception
        {
            get
            {
                // When nothing was recorded but cancel is signalled, each read builds a new
                // exception, so a cancelled task reports a cause.
                if (_ex == null && _cancel.WaitOne(0, false))
                {
                    return new Exception("Task cancelled.");
                }
                return _ex;
            }
            set
            {
                _ex = value;
            }
        }
        public ArrayList Args
        {
            get { return _args; }
        }
        public ArrayList RtnArgs
        {
            get { return _rtnArgs; }
        }
        public ManualResetEvent Cancel
        {
            get { return _cancel; }
        }
        public TaskCommand()
        {
            _cancel = new ManualResetEvent(false);
            _args = new ArrayList();
            _rtnArgs = new ArrayList();
        }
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
                    // Afterwards Args, RtnArgs and Cancel return null.
                    _cancel = null;
                    _args = null;
                    _rtnArgs = null;
                    DoProgress = null;
                }
            }
            _disposed = true;
        }

        private bool _disposed = false;
        ~TaskCommand()
        {
            Dispose(false);
        }
    }
}
