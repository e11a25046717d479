/*
 * Wraps BinaryFormatter for a deep copy, made by serializing into a memory stream and reading it
 * back, and for saving an object graph to a file or loading it from one.
 */
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace Peldedor.Adranon.Serialize
{
	/// <summary>
	/// Deep copies and files through the binary formatter; the types must be [Serializable].
	/// </summary>
	public static class BinSerializerEx
	{
		public static object ObjectCopy(object obj)
		{
			using (MemoryStream ms = new MemoryStream())
			{
				BinaryFormatter bf = new BinaryFormatter();
				bf.Serialize(ms, obj);
				// Rewinds the stream so Deserialize reads the bytes just written from their start.
				ms.Position = 0;
				return bf.Deserialize(ms);
			}
		}

		public static void ObjectSaveToFile(object obj, string fileName)
		{
			using (FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
			{
				new BinaryFormatter().Serialize(fs, obj);
			}
		}

		public static void ObjectReadFromFile<T>(ref T obj, string fileName)
		{
			using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read))
			{
				obj = (T)new BinaryFormatter().Deserialize(fs);
			}
		}
	}
}
