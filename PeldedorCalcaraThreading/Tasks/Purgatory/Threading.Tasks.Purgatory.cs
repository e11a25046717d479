/*
 * A producer keeps a shared Queue<int> topped up to 20 random values from 0 to 99 and sets
 * NewItemEvent for each one. A consumer removes one item each time WaitAny on the shared event
 * array returns an index other than 1. Both lock the queue's SyncRoot, and so does the helper that
 * prints the queue. Each thread prints its own count when its loop ends.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Threading;

#endregion

namespace Peldedor.Calcara.Threading.Tasks.Purgatory
{
	public class Producer
	{
		private Queue<int> _queue;
		private SyncEvents _syncEvents;
		public Producer(Queue<int> q, SyncEvents e)
		{
			_queue = q;
			_syncEvents = e;
		}

		// Thread method for producing
		public void ThreadRun()
		{
			int count = 0;
			Random r = new Random();

			// WaitOne with a zero timeout only polls the exit event, so the producer keeps looping
			// and refilling until that event is set.
			while (!_syncEvents.ExitThreadEvent.WaitOne(0, false))
			{
				lock (((System.Collections.ICollection)_queue).SyncRoot)
				{
					while (_queue.Count < 20)
					{
						// produce a new item and put on queue
						_queue.Enqueue(r.Next(0, 100));
						_syncEvents.NewItemEvent.Set();
						count++;
					}
				}
			}
			Console.WriteLine("Producer thread: produced {0} items", count);
		}
	}

	public class Consumer
	{
		private Queue<int> _queue;
		private SyncEvents _syncEvents;
		public Consumer(Queue<int> q, SyncEvents e)
		{
			_queue = q;
			_syncEvents = e;
		}

		// Thread method for consuming
		public void ThreadRun()
		{
			int count = 0;
			// Index 1 of EventArray ends the loop; any other index removes exactly one item.
			while (WaitHandle.WaitAny(_syncEvents.EventArray) != 1)
			{
				lock (((System.Collections.ICollection)_queue).SyncRoot)
				{
					_queue.Dequeue();
				}
				count++;
			}
			Console.WriteLine("Consumer Thread: consumed {0} items", count);
		}
	}

	public class ThreadSyncSample
	{
		public static void ShowQueueContents(Queue<int> q)
		{
			lock (((System.Collections.ICollection)q).SyncRoot)
			{
				foreach (int i in q)
				{
					Console.Write("{0} ", i);
				}
			}
			Console.WriteLine();
		}
	}

}
