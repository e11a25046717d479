/*
 * Keeps values in a dictionary for lookup and their keys in a list for order, so enumeration
 * yields pairs in the order keys first arrived; each mutator updates both collections together.
 */
using System.Collections;
using System.Collections.Generic;

namespace Peldedor.Adranon.Collections.Generic
{
	/// <summary>
	/// Values by key, enumerated in the order they were added.
	/// </summary>
	public class KeyedList<TKey, TValue> : IEnumerable<KeyValuePair<TKey, TValue>>
	{
		private readonly Dictionary<TKey, TValue> _items = new Dictionary<TKey, TValue>();
		private readonly List<TKey> _keys = new List<TKey>();

		public void Add(TKey key, TValue value)
		{
			// Dictionary.Add throws on a duplicate key before _keys is touched, so the list never
			// holds a key twice.
			_items.Add(key, value);
			_keys.Add(key);
		}

		public bool Remove(TKey key)
		{
			_keys.Remove(key);
			return _items.Remove(key);
		}

		public void Clear()
		{
			_items.Clear();
			_keys.Clear();
		}

		public bool ContainsKey(TKey key)
		{
			return _items.ContainsKey(key);
		}

		public TValue this[TKey key]
		{
			get { return _items[key]; }
			set
			{
				// Only a new key is appended; overwriting an existing key keeps its original place
				// in the order.
				if (!_items.ContainsKey(key))
					_keys.Add(key);
				_items[key] = value;
			}
		}

		public int Count { get { return _keys.Count; } }

		public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator()
		{
			foreach (TKey key in _keys)
				yield return new KeyValuePair<TKey, TValue>(key, _items[key]);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}
}
