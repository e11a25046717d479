/*
 * Defines a typed settings interface and an implementation backed by a dictionary of strings,
 * filled from the XML file in the constructor and written back by Save. Values are kept as
 * invariant-culture text: PutSetting formats them and GetSetting parses them back to T. The
 * dictionary's lock guards its use in GetSetting, PutSetting and Save.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;

namespace Peldedor.Galvalia.Config
{
	/// <summary>
	/// Named settings; GetSetting gives defaultValue when the key is missing or unreadable.
	/// </summary>
	public interface iSettings
	{
		void GetSetting<T>(string key, T defaultValue, ref T value);
		void PutSetting(string key, object value);
	}

	/// <summary>
	/// Settings kept in an XML file as &lt;Settings&gt;&lt;Setting Key="..."&gt;value&lt;/Setting&gt;.
	/// The file is read when the object is made; with autoSave every PutSetting rewrites it.
	/// </summary>
	public class XMLSettings : iSettings
	{
		private readonly string _fileName;
		private readonly bool _autoSave;
		private readonly Dictionary<string, string> _values = new Dictionary<string, string>();

		public XMLSettings(string fileName, bool autoSave)
		{
			_fileName = fileName;
			_autoSave = autoSave;
			// A missing file leaves the settings empty, so each GetSetting returns its default
			// until values are put.
			if (!File.Exists(fileName))
				return;
			XmlDocument doc = new XmlDocument();
			doc.Load(fileName);
			// Only the Key attribute and the element text are read; a later duplicate key
			// overwrites an earlier one.
			foreach (XmlElement e in doc.DocumentElement.GetElementsByTagName("Setting"))
				_values[e.GetAttribute("Key")] = e.InnerText;
		}

		public string FileName { get { return _fileName; } }

		public void GetSetting<T>(string key, T defaultValue, ref T value)
		{
			string s;
			lock (_values)
			{
				if (!_values.TryGetValue(key, out s))
				{
					value = defaultValue;
					return;
				}
			}
			try
			{
				Type type = typeof(T);
				// DateTime is read with RoundtripKind to match the "o" text PutSetting writes.
				// Enums parse by name or number, case-sensitively. Everything else goes through
				// Convert.ChangeType.
				if (type == typeof(DateTime))
					value = (T)(object)DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
				else if (type.IsEnum)
					value = (T)Enum.Parse(type, s);
				else
					value = (T)Convert.ChangeType(s, type, CultureInfo.InvariantCulture);
			}
			catch (Exception)
			{
				// Any parse failure, such as "abc" read as an int, falls back to defaultValue
				// instead of throwing.
				value = defaultValue;
			}
		}

		public void PutSetting(string key, object value)
		{
			string s;
			// DateTime is tested before IFormattable because it also implements IFormattable and
			// would otherwise get the general format, losing its sub-second part.
			if (value is DateTime)
				s = ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
			else if (value is IFormattable)
				s = ((IFormattable)value).ToString(null, CultureInfo.InvariantCulture);
			else
				s = value == null ? string.Empty : value.ToString();
			lock (_values)
			{
				_values[key] = s;
			}
			if (_autoSave)
				Save();
		}

		public void Save()
		{
			XmlDocument doc = new XmlDocument();
			doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", null));
			XmlElement root = doc.CreateElement("Settings");
			doc.AppendChild(root);
			lock (_values)
			{
				foreach (KeyValuePair<string, string> kv in _values)
				{
					XmlElement e = doc.CreateElement("Setting");
					e.SetAttribute("Key", kv.Key);
					e.InnerText = kv.Value;
					root.AppendChild(e);
				}
				// The folder is created first because XmlDocument.Save fails when the folder does
				// not exist.
				string dir = Path.GetDirectoryName(Path.GetFullPath(_fileName));
				Directory.CreateDirectory(dir);
				doc.Save(_fileName);
			}
		}
	}
}
