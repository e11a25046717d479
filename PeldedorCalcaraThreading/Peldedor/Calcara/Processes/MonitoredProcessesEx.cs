namespace Peldedor.Calcara.Processes {
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Runtime.CompilerServices;

	using Peldedor.Calcara.Events;
	using Peldedor.Calcara.PInvoke;


	/// <summary>
	///  Monitored processes. Contains a collection of processes within one object.
	/// </summary>
	public class MonitoredProcessesEx : IDisposable, IEnumerable {


		/// <summary>
		///  Error description.
		/// </summary>
		private string _errDescr = string.Empty;

		/// <summary>
		///  Process collection.
		/// </summary>
		private Dictionary<string, MonitoredProcessEx> _plist;

		/// <summary>
		///  This Lock.
		/// </summary>
		private object _thisLock = new object();

		/// <summary>
		///  OnProcessInfo.
		/// </summary>
		private d_ProcessInfo ProcessInfoEvent;

		/// <summary>
		///  Disposed.
		/// </summary>
		private bool _disposed;



		///////////////////////////////////////////////////////////////////////
		#region constructor

		/// <summary>
		///  Default constructor.
		/// </summary>
		public MonitoredProcessesEx() {
			_plist = new Dictionary<string, MonitoredProcessEx>();
		}

		#endregion constructor


		///////////////////////////////////////////////////////////////////////
		#region _event

		/// <summary>
		///  OnProcessInfo.
		/// </summary>
		public event d_ProcessInfo ProcessInfo {
			// Synchronized locks the instance for add and remove, so concurrent subscribers do not
			// overwrite each other's delegates.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add {
				ProcessInfoEvent = (d_ProcessInfo)Delegate.Combine(ProcessInfoEvent, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove {
				ProcessInfoEvent = (d_ProcessInfo)Delegate.Remove(ProcessInfoEvent, value);
			}
		}

		private void ProcessInfoProc(ProcessEventArgs args) {
			// The handler is copied to a local, so an unsubscribe after this read cannot change
			// which handlers are invoked.
			d_ProcessInfo handler = ProcessInfoEvent;
			InvocationHelper<d_ProcessInfo>.Invoke(handler, new object[] { args });
		}
		#endregion event


		///////////////////////////////////////////////////////////////////////
		#region public methods

		/// <summary>
		///  Add a process to collection. If it already exists it will be returned.
		/// </summary>
		/// <param name="pi">ProcessInfoEx.</param>
		/// <returns>The monitored process, or null on error.</returns>
		public MonitoredProcessEx Add(ref ProcessInfoEx pi) {
			// Lookup and insert happen under one lock, so two callers with the same key cannot
			// both create a process.
			lock (_thisLock) {
				try {
					/*
						Check for process already being monitored.
					 */
					if (_plist.ContainsKey(pi.Key)) {
						// An existing entry is returned unchanged. The passed info is not used and
						// no second handler is attached.
						return (MonitoredProcessEx)_plist[pi.Key];
					}

					/*
						Create a new instance.
					 */
					MonitoredProcessEx newProcess = new MonitoredProcessEx(
						ref pi
					);
					// Each process's notifications are forwarded to this collection's subscribers.
					newProcess.Info += new d_ProcessInfo(ProcessInfoProc);

					_plist.Add(pi.Key, newProcess);

					return newProcess;
				} catch (Exception ex) {
					// Errors are not rethrown. The message is kept in ErrDescr and null is
					// returned, so callers must check for null.
					_errDescr = ex.Message;

					return null;
				}
			}
		} // </Add>


		/// <summary>
		///  Returns an enumerator over the monitored processes.
		/// </summary>
		/// <returns>IEnumerator</returns>
		public IEnumerator GetEnumerator() {
			// This enumerates the dictionary values without the lock. Adding a process during
			// enumeration makes the enumerator throw on its next move.
			return (IEnumerator)_plist.Values.GetEnumerator();
		} // </public methods>

		#endregion public methods


		///////////////////////////////////////////////////////////////////////
		#region public properties

		/// <summary>
		///  The error description.
		/// </summary>
		public string ErrDescr {
			get { return _errDescr; }
		}

		#endregion public properties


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

					} finally {
						_thisLock = null;
					}
				}
			}

			_disposed = true;
		}


		/// <summary>
		///  Destructor/finalizer.
		/// </summary>
		~MonitoredProcessesEx() {
			Dispose(false);
		}

		#endregion Dispose
	}
}
