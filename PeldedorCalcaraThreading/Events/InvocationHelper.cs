using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.ExceptionServices;

namespace Peldedor.Calcara.Events
{
	/// <summary>
	/// Calls every target of a delegate in turn. A target that is a control of another thread
	/// (ISynchronizeInvoke with InvokeRequired) is called on its own thread with BeginInvoke.
	/// A null handler does nothing.
	/// </summary>
	public static class InvocationHelper<T> where T : class
	{
		public static void Invoke(T handler, params object[] args)
		{
			Delegate d = handler as Delegate;
			if (d == null)
				return;
			foreach (Delegate single in d.GetInvocationList())
			{
				ISynchronizeInvoke si = single.Target as ISynchronizeInvoke;
				if (si != null && si.InvokeRequired)
				{
					si.BeginInvoke(single, args);
					continue;
				}
				try
				{
					single.DynamicInvoke(args);
				}
				catch (TargetInvocationException ex)
				{
					ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
				}
			}
		}
	}
}
