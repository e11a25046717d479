using System;
using System.Text;
using System.Reflection;
using System.Collections;
using System.Collections.Specialized;

namespace Peldedor.Galvalia.NetTrace
{
	/// <summary>
	/// Writes Public Property names and values to a string. (for debugging)
	/// </summary>
	internal class DebugWriter
	{		
		private static string WritePropertiesToString(object o, ArrayList members, string strAnnotation, string strDelimTop, string strDelimBottom, string strDelimBetween)
		{
			StringBuilder stbOuput = new StringBuilder();

			stbOuput.Append(Tracer.strIndent + strDelimTop + "\n");
			
			// A null note is not equal to string.Empty, so it still writes an indented empty line.
			if (strAnnotation != string.Empty)
				stbOuput.Append(Tracer.strIndent + strAnnotation + "\n");
			
			PropertyInfo Property;	
			FieldInfo Field;
				
			int intCount = members.Count;
			int intIter = 0;
				
			object objVal;
			string strVal;
	
			foreach (MemberInfo Member in members)
			{
				intIter++;

				try
				{
					// Reflection returns subclasses of PropertyInfo, so the subclass test matches
					// properties; any other member is treated as a field.
					if (Member.GetType().IsSubclassOf(typeof(PropertyInfo)))
					{
						Property = (PropertyInfo)Member;
						stbOuput.Append(Tracer.strIndent + Property.Name + ": ");
						
						// Reading a property runs its getter, and an indexed property throws here;
						// both cases land in the catch blocks below.
						objVal = Property.GetValue(o, null);						
					}
					else //field
					{
						Field = (FieldInfo)Member;
						stbOuput.Append(Tracer.strIndent + Field.Name + ": ");
						
						objVal = Field.GetValue(o);					
					}
					
					strVal = objVal == null ? "NULL" : objVal.ToString();
					
					stbOuput.Append(strVal);
					stbOuput.Append("\n");
				}
				catch (TargetInvocationException e)
				{
					stbOuput.Append("CALL FAILED - ");
					stbOuput.Append(e.InnerException.Message);
				}
				catch (Exception e)
				{
					stbOuput.Append("CALL FAILED - ");
					stbOuput.Append(e.Message);
				}

				// The separator goes only between entries: with 3 members it is written after the
				// first and second, never after the last.
				if (strDelimBetween != null && strDelimBetween.Length > 0 && intIter < intCount)
				{
					stbOuput.Append(Tracer.strIndent + strDelimBetween);
					stbOuput.Append("\n");
				}
					
			}
			
			//no public properties
			if (intIter == 0)			
				stbOuput.Append("No public properties\n");
			
			stbOuput.Append(Tracer.strIndent + strDelimBottom);

			return stbOuput.ToString();
		}

		internal static string WriteToString(object o, string strAnnotation)
		{
			return WriteToString(o, strAnnotation, "---", "---", string.Empty);
		}


		/// <summary>
		/// Takes an <see cref="Object"/> as a parameter and returns 
		/// a string containing all public properties.
		/// </summary>
		/// <param name="o">The object you wish to write.</param>
		/// <returns></returns>
		private static string WriteToString(object o, string strAnnotation, string strDelimTop, string strDelimBottom, string strDelimBetween)
		{		
			// Fields are added before properties, so every field is listed ahead of every
			// property.
			ArrayList stbMemberInfo = new ArrayList();

			foreach (FieldInfo fieldInfo in o.GetType().GetFields(
				BindingFlags.Public | BindingFlags.Instance))
			{
				stbMemberInfo.Add(fieldInfo);
			}

			foreach (PropertyInfo propInfo in o.GetType().GetProperties(
				BindingFlags.Public | BindingFlags.Instance))
			{
				stbMemberInfo.Add(propInfo);
			}

			return WritePropertiesToString(o, stbMemberInfo, strAnnotation, strDelimTop, strDelimBottom, strDelimBetween);
		}

		internal static string WriteToString(object o, string strAnnotation, string[] stclPropertyNames)
		{
			StringCollection stcl = new StringCollection();
			
			// A null array throws here before anything is written.
			stcl.AddRange(stclPropertyNames);
			
			return WriteToString(o, stcl, strAnnotation);
		}

		/// <summary>
		/// Takes an <see cref="Object"/> as a parameter and returns 
		/// a string containing the members whose names are provided.
		/// </summary>
		/// <param name="o">The object you wish to write.</param>
		/// <param name="stclPropertyNames">A collection of property names, one per line, indicating properties you wish to retrieve values for.</param>
		/// <returns></returns>
		private static string WriteToString(object o, StringCollection stclPropertyNames, string strAnnotation)
		{
			return WriteToString(o, stclPropertyNames, strAnnotation, "---", "---", string.Empty);
		}

		private static string WriteToString(object o, StringCollection stclPropertyNames, string strAnnotation, string strDelimTop, string strDelimBottom, string strDelimBetween)
		{
			Type theType = o.GetType();
			ArrayList stcl = new ArrayList();
			object objMember;
	
			// Each name is looked up as a public property first and as a field only if no property
			// matches; names matching neither are dropped without any output.
			foreach (string strProp in stclPropertyNames)
			{
				// Throws AmbiguousMatchException when several properties share the name, and that
				// is not caught here.
				objMember = theType.GetProperty(strProp);
				
				if (objMember != null)
					stcl.Add(objMember);
				else
				{				
					objMember = theType.GetField(strProp);
					
					if (objMember != null)
						stcl.Add(objMember);
				}
			}

			return WritePropertiesToString(o, stcl, strAnnotation, strDelimTop, strDelimBottom, strDelimBetween);
		}
	}
}
