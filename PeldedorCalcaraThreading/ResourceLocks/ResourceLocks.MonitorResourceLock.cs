/*
 * Maps write acquire and release onto Monitor.Enter and Monitor.Exit on one object, giving an
 * exclusive, recursive lock that the acquiring thread must release.
 */
using System.Threading;

namespace Peldedor.Calcara.Threading.ResourceLocks
{
	public sealed class MonitorResourceLock : ResourceLock
	{
		private readonly object m_lock;

		public MonitorResourceLock() : base(ResourceLockFlags.AcquiringThreadMustRelease | ResourceLockFlags.SupportsRecursion | ResourceLockFlags.IsMutualExclusive)
		{
			// With no object given, the lock instance itself serves as the monitor.
			m_lock = this;
		}

		public MonitorResourceLock(object obj) : base(ResourceLockFlags.AcquiringThreadMustRelease | ResourceLockFlags.SupportsRecursion | ResourceLockFlags.IsMutualExclusive)
		{
			m_lock = obj;
		}

		protected override void OnWaitToWrite()
		{
			Monitor.Enter(m_lock);
		}

		protected override void OnDoneWriting()
		{
			Monitor.Exit(m_lock);
		}
	}
}
