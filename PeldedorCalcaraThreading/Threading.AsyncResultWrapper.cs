/*
 * Base IAsyncResult that tracks completion, an optional exception and a lazily created wait
 * handle, and runs the callback when completion is recorded. Subclasses call Complete when their
 * work ends. Callers then end the operation once through WaitForComplete, which blocks if needed,
 * closes the handle and rethrows any stored exception.
 */
using System;
using System.Threading;

namespace Peldedor.Calcara.Threading
{
	public abstract class AsyncResultWrapper : IAsyncResult
	{
		private AsyncCallback _callback;
		private object _state;
		private bool _completedSynchronously;
		private bool _endCalled;
		protected Exception _ex;
		private bool _isCompleted;
		private ManualResetEvent _manualResetEvent;
		private object _thisLock;

		protected AsyncResultWrapper(AsyncCallback callback, object state)
		{
			_callback = callback;
			_state = state;
			_thisLock = new object();
		}

		public object AsyncState { get { return _state; } }

		public WaitHandle AsyncWaitHandle
		{
			get
			{
				// The check is repeated under the lock so that only one event is created. The
				// event starts signaled if completion has already happened, so a handle obtained
				// late never blocks.
				if (_manualResetEvent != null)
					return _manualResetEvent;

				lock (ThisLock)
				{
					if (_manualResetEvent == null)
						_manualResetEvent = new ManualResetEvent(_isCompleted);
				}
				return _manualResetEvent;
			}
		}
		public bool CompletedSynchronously { get { return _completedSynchronously; } }
		public bool IsCompleted { get { return _isCompleted; } }
		private object ThisLock { get { return _thisLock; } }

		protected void Complete(bool completedSynchronously)
		{
			// Later calls return here, without changing state or invoking the callback again.
			if (_isCompleted)
				return;

			_completedSynchronously = completedSynchronously;
			if (completedSynchronously)
			{
				_isCompleted = true;
			}
			else
			{
				// Setting the flag under the same lock as the handle getter means a handle made
				// concurrently is either created signaled or set here.
				lock (ThisLock)
				{
					_isCompleted = true;
					if (_manualResetEvent != null)
					{
						_manualResetEvent.Set();
					}
				}
			}
			if (_callback != null)
				Peldedor.Calcara.Events.InvocationHelper<AsyncCallback>.Invoke(_callback, this);
		}

		protected void Complete(bool completedSynchronously, Exception exception)
		{
			_ex = exception;
			Complete(completedSynchronously);
		}

		protected static TAsyncResult WaitForComplete<TAsyncResult>(IAsyncResult result) where TAsyncResult : AsyncResultWrapper
		{
			if (result == null)
				throw new ArgumentNullException("result");

			TAsyncResult ar = result as TAsyncResult;
			if (ar == null)
				throw new ArgumentException("Invalid async result.", "result");
			if (ar._endCalled)
				throw new InvalidOperationException("Async object already ended.");

			// The operation is marked ended before the wait, so a second call throws even while
			// the first is still blocked.
			ar._endCalled = true;
			if (!ar._isCompleted)
				ar.AsyncWaitHandle.WaitOne();

			if (ar._manualResetEvent != null)
				ar._manualResetEvent.Close();

			if (ar._ex != null)
				throw ar._ex;

			return ar;
		}
	}
}
