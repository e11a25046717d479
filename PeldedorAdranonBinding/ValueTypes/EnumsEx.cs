using System;

namespace Peldedor.Adranon.ValueTypes
{
	/// <summary>
	/// Enum items as their names, used for device model / origin strings.
	/// </summary>
	public class EnumsEx
	{
		private static readonly EnumsEx _value = new EnumsEx();

		public static EnumsEx Value { get { return _value; } }

		public string EnumItemToString(Enum item)
		{
			return item.ToString();
		}

		/// <summary>
		/// The item of defaultItem's enum named (ignoring case) or numbered by text; defaultItem
		/// when text is empty or names no item.
		/// </summary>
		public object StringToEnumItem(string text, Enum defaultItem)
		{
			if (StringsEx.IsEmptyOrNull(text))
				return defaultItem;
			try
			{
				return Enum.Parse(defaultItem.GetType(), text.Trim(), true);
			}
			catch (ArgumentException)
			{
				return defaultItem;
			}
		}
	}

	public static class StringsEx
	{
		public static bool IsEmptyOrNull(string text)
		{
			return text == null || text.Length == 0;
		}

		/// <summary>
		/// The characters from start up to, not including, stop.
		/// </summary>
		public static string SubstringEx(this string text, int start, int stop)
		{
			return text.Substring(start, stop - start);
		}
	}

	/// <summary>
	/// A time span given in seconds.
	/// </summary>
	public class TimeSpanEx
	{
		private readonly TimeSpan _timeSpan;

		public TimeSpanEx(double seconds)
		{
			_timeSpan = TimeSpan.FromSeconds(seconds);
		}

		public TimeSpan TimeSpan { get { return _timeSpan; } }
	}

	public enum BindingChangeType
	{
		Added
	}

	public class BindingChangedEventArgs<T> : EventArgs
	{
		private readonly BindingChangeType _changeType;
		private readonly T _oldValue;
		private readonly T _newValue;

		public BindingChangedEventArgs(BindingChangeType changeType, T oldValue, T newValue)
		{
			_changeType = changeType;
			_oldValue = oldValue;
			_newValue = newValue;
		}

		public BindingChangeType ChangeType { get { return _changeType; } }
		public T OldValue { get { return _oldValue; } }
		public T NewValue { get { return _newValue; } }
	}
}
