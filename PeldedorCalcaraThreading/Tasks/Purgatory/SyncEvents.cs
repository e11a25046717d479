using System.Threading;

namespace Peldedor.Calcara.Threading.Tasks.Purgatory
{
	/// <summary>
	/// Events shared by Producer and Consumer. EventArray holds NewItemEvent at index 0 and
	/// ExitThreadEvent at index 1.
	/// </summary>
	public class SyncEvents
	{
		private readonly EventWaitHandle _newItemEvent = new AutoResetEvent(false);
		private readonly EventWaitHandle _exitThreadEvent = new ManualResetEvent(false);
		private readonly WaitHandle[] _eventArray;

		public SyncEvents()
		{
			_eventArray = new WaitHandle[] { _newItemEvent, _exitThreadEvent };
		}

		public EventWaitHandle ExitThreadEvent { get { return _exitThreadEvent; } }
		public EventWaitHandle NewItemEvent { get { return _newItemEvent; } }
		public WaitHandle[] EventArray { get { return _eventArray; } }
	}
}
