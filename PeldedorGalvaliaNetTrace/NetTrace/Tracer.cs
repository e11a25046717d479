using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;

namespace Peldedor.Galvalia.NetTrace
{
	/// <summary>
	/// Marks an enum whose members are trace tags, so the tag dialog lists it.
	/// </summary>
	[AttributeUsage(AttributeTargets.Enum)]
	public class TraceTagsAttribute : Attribute { }

	/// <summary>
	/// Caption of a trace tag enum in the tag dialog.
	/// </summary>
	[AttributeUsage(AttributeTargets.Enum)]
	public class EnumDescAttribute : Attribute
	{
		public readonly string Description;
		public EnumDescAttribute(string description) { Description = description; }
	}

	/// <summary>
	/// Text shown for one trace tag.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)]
	public class TagDescAttribute : Attribute
	{
		public readonly string Description;
		public TagDescAttribute(string description) { Description = description; }
	}

	/// <summary>
	/// The trace levels a tag writes; a tag without it writes every level.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)]
	public class TypeAttribute : Attribute
	{
		public readonly TraceLevel[] Levels;
		public TypeAttribute(params TraceLevel[] levels) { Levels = levels; }
	}

	/// <summary>
	/// Writes tagged messages to System.Diagnostics.Trace while Enabled. Tags can be switched
	/// off one by one (ShowTraceTagDialog), and a tag's Type attribute limits its levels.
	/// </summary>
	public static class Tracer
	{
		public static string strIndent = "    ";
		private static bool _enabled;
		private static readonly HashSet<string> _disabledTags = new HashSet<string>();

		public static bool Enabled
		{
			get { return _enabled; }
			set { _enabled = value; }
		}

		public static void Trace(Enum tag, string message)
		{
			Trace(tag, TraceLevel.Info, message);
		}

		public static void Trace(Enum tag, TraceLevel level, string format, params object[] args)
		{
			if (!_enabled || !TagEnabled(tag, level))
				return;
			string msg = format;
			try
			{
				if (args != null && args.Length > 0)
					msg = string.Format(format, args);
			}
			catch (FormatException) { }
			System.Diagnostics.Trace.WriteLine(string.Format("{0:HH:mm:ss.fff} {1} {2}.{3}: {4}",
				DateTime.Now, level, tag.GetType().Name, tag, msg));
		}

		public static bool TagEnabled(Enum tag, TraceLevel level)
		{
			lock (_disabledTags)
			{
				if (_disabledTags.Contains(TagKey(tag)))
					return false;
			}
			FieldInfo fi = tag.GetType().GetField(tag.ToString());
			TypeAttribute ta = fi == null ? null : (TypeAttribute)Attribute.GetCustomAttribute(fi, typeof(TypeAttribute));
			return ta == null || Array.IndexOf(ta.Levels, level) >= 0;
		}

		public static void SetTagEnabled(Enum tag, bool enabled)
		{
			lock (_disabledTags)
			{
				if (enabled)
					_disabledTags.Remove(TagKey(tag));
				else
					_disabledTags.Add(TagKey(tag));
			}
		}

		private static string TagKey(Enum tag)
		{
			return tag.GetType().FullName + "." + tag.ToString();
		}

		/// <summary>
		/// Lists the tags of every loaded enum marked TraceTags; unchecking a tag silences it.
		/// </summary>
		public static void ShowTraceTagDialog(IWin32Window owner)
		{
			List<Enum> tags = new List<Enum>();
			using (Form f = new Form())
			{
				CheckedListBox lst = new CheckedListBox();
				lst.Dock = DockStyle.Fill;
				lst.CheckOnClick = true;
				foreach (Assembly asm in AppDomain.CurrentDomain.GetAssemblies())
				{
					Type[] types;
					try { types = asm.GetTypes(); }
					catch (ReflectionTypeLoadException ex) { types = ex.Types; }
					foreach (Type type in types)
					{
						if (type == null || !type.IsEnum || !type.IsDefined(typeof(TraceTagsAttribute), false))
							continue;
						EnumDescAttribute ed = (EnumDescAttribute)Attribute.GetCustomAttribute(type, typeof(EnumDescAttribute));
						foreach (Enum tag in Enum.GetValues(type))
						{
							TagDescAttribute td = (TagDescAttribute)Attribute.GetCustomAttribute(type.GetField(tag.ToString()), typeof(TagDescAttribute));
							tags.Add(tag);
							lst.Items.Add((ed == null ? type.Name : ed.Description) + ": " + (td == null ? tag.ToString() : td.Description),
								TagEnabled(tag, TraceLevel.Error));
						}
					}
				}
				Button ok = new Button();
				ok.Text = "OK";
				ok.Dock = DockStyle.Bottom;
				ok.DialogResult = DialogResult.OK;
				f.Text = "Trace tags";
				f.Controls.Add(lst);
				f.Controls.Add(ok);
				f.AcceptButton = ok;
				if (f.ShowDialog(owner) == DialogResult.OK)
				{
					for (int i = 0; i < tags.Count; i++)
						SetTagEnabled(tags[i], lst.GetItemChecked(i));
				}
			}
		}
	}
}
