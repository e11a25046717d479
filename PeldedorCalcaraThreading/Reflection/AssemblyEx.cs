using System;
using System.Collections.Generic;
using System.Reflection;

namespace Peldedor.Calcara.Reflection
{
	public static class AssemblyEx
	{
		public static Assembly LoadAssembly(string path)
		{
			return Assembly.LoadFrom(path);
		}

		/// <summary>
		/// The concrete classes of the assembly that have a base class of that name (simple or
		/// full name) anywhere up their chain.
		/// </summary>
		public static List<Type> FindAnyObjectInheritingFrom(this Assembly assembly, string baseTypeName)
		{
			List<Type> found = new List<Type>();
			foreach (Type type in assembly.GetTypes())
			{
				if (!type.IsClass || type.IsAbstract)
					continue;
				for (Type b = type.BaseType; b != null; b = b.BaseType)
				{
					if (b.Name == baseTypeName || b.FullName == baseTypeName)
					{
						found.Add(type);
						break;
					}
				}
			}
			return found;
		}
	}
}
