using System;
using System.Diagnostics;
using System.Threading;
using Peldedor.Galvalia.NetTrace;

namespace Peldedor.Calcara.Threading.Tasks
{
	/// <summary>
	/// A background thread that raises DoWork over and over until Cancel. The handler gets the
	/// cancel event, so a long handler can loop on its own and leave when it is set.
	/// </summary>
	public class ContinuusThread
	{
		public delegate void d_DoWork(ManualResetEvent cancelThread);

		public event d_DoWork DoWork;

		private readonly ManualResetEvent _cancel = new ManualResetEvent(false);
		private readonly object _thisLock = new object();
		private Thread _thread;
		private ThreadPriority _priority = ThreadPriority.Normal;

		public ThreadPriority Priority
		{
			get { return _priority; }
			set
			{
				lock (_thisLock)
				{
					_priority = value;
					if (_thread != null && _thread.IsAlive)
						_thread.Priority = value;
				}
			}
		}

		public bool Running
		{
			get { lock (_thisLock) { return _thread != null && _thread.IsAlive; } }
		}

		/// <summary>
		/// Does nothing while the thread runs.
		/// </summary>
		public void Start()
		{
			lock (_thisLock)
			{
				if (_thread != null && _thread.IsAlive)
					return;
				_cancel.Reset();
				_thread = new Thread(new ThreadStart(Loop));
				_thread.IsBackground = true;
				_thread.Priority = _priority;
				_thread.Name = "ContinuusThread";
				_thread.Start();
			}
		}

		/// <summary>
		/// Asks the loop to stop and waits for it a few seconds: False when it is still running
		/// (blocked, say, in a call to a window whose thread is the one waiting here), so the
		/// caller may ask again instead of hanging.
		/// </summary>
		public bool Cancel()
		{
			return Cancel(5000);
		}

		/// <summary>
		/// True when the thread has stopped (or never ran) within the timeout. Called from the
		/// loop's own thread it only asks, and returns False.
		/// </summary>
		public bool Cancel(int millisecondsTimeout)
		{
			Thread worker;
			lock (_thisLock)
			{
				worker = _thread;
			}
			_cancel.Set();
			if (worker == null)
				return true;
			if (worker == Thread.CurrentThread)
				return false;
			return worker.Join(millisecondsTimeout);
		}

		private void Loop()
		{
			while (!_cancel.WaitOne(0, false))
			{
				d_DoWork handler = DoWork;
				if (handler == null)
				{
					_cancel.WaitOne(100, false);
					continue;
				}
				try
				{
					handler(_cancel);
				}
				catch (Exception ex)
				{
					// The loop goes on; a failing pass is traced and retried after a pause.
					Tracer.Trace(t.ContinuusThread, TraceLevel.Error, ex.Message);
					_cancel.WaitOne(100, false);
				}
			}
		}
	}
}
