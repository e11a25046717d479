using System.Threading;

namespace Peldedor.Calcara.Threading.ResourceLocks
{
	/// <summary>
	/// One writer or many readers. A thread may take the lock again while it holds it, but a
	/// thread holding only the read side cannot then take the write side.
	/// </summary>
	public sealed class OneManyResourceLock : ResourceLock
	{
		private readonly ReaderWriterLockSlim _rw = new ReaderWriterLockSlim(LockRecursionPolicy.SupportsRecursion);

		public OneManyResourceLock() : base(ResourceLockFlags.AcquiringThreadMustRelease | ResourceLockFlags.SupportsRecursion) { }

		protected override void OnWaitToRead() { _rw.EnterReadLock(); }

		protected override void OnDoneReading() { _rw.ExitReadLock(); }

		protected override void OnWaitToWrite() { _rw.EnterWriteLock(); }

		protected override void OnDoneWriting() { _rw.ExitWriteLock(); }

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				_rw.Dispose();
		}
	}
}
