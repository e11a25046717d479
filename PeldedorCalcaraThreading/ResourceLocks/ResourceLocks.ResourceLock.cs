using System;
using System.Threading;

namespace Peldedor.Calcara.Threading.ResourceLocks
{
	[Flags]
	public enum ResourceLockFlags
	{
		None = 0,
		IsMutualExclusive = 1,
		SupportsRecursion = 2,
		AcquiringThreadMustRelease = 4
	}

	/// <summary>
	/// Base of the locks. WaitToRead / WaitToWrite return an IDisposable that releases the lock,
	/// for use in using / Using blocks. Unless overridden, reading takes the write side, so a
	/// lock is exclusive by default.
	/// </summary>
	public abstract class ResourceLock : IDisposable
	{
		private readonly ResourceLockFlags _flags;

		protected ResourceLock(ResourceLockFlags flags)
		{
			_flags = flags;
		}

		public ResourceLockFlags Flags { get { return _flags; } }

		public bool IsMutualExclusive { get { return (_flags & ResourceLockFlags.IsMutualExclusive) != 0; } }

		public IDisposable WaitToRead()
		{
			OnWaitToRead();
			return new Releaser(this, false);
		}

		public IDisposable WaitToWrite()
		{
			OnWaitToWrite();
			return new Releaser(this, true);
		}

		public void DoneReading() { OnDoneReading(); }

		public void DoneWriting() { OnDoneWriting(); }

		protected virtual void OnWaitToRead() { OnWaitToWrite(); }

		protected virtual void OnDoneReading() { OnDoneWriting(); }

		protected abstract void OnWaitToWrite();

		protected abstract void OnDoneWriting();

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing) { }

		/// <summary>
		/// Releases once, however often it is disposed.
		/// </summary>
		private sealed class Releaser : IDisposable
		{
			private ResourceLock _lock;
			private readonly bool _write;

			public Releaser(ResourceLock rl, bool write)
			{
				_lock = rl;
				_write = write;
			}

			public void Dispose()
			{
				ResourceLock rl = Interlocked.Exchange(ref _lock, null);
				if (rl == null)
					return;
				if (_write)
					rl.OnDoneWriting();
				else
					rl.OnDoneReading();
			}
		}
	}
}
