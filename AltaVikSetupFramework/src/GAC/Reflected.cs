using System;
using System.Reflection;

namespace AltaVik.SetupFramework.GAC
{
	/// <summary>
	/// Reflects a static property of a class.
	///  Use GetProperty and GetField, supply the class and field/property name
	/// </summary>
	public class Reflected
	{
		/// <summary>
		/// A Type argument reads a static member; any other object reads an instance member of its
		/// runtime type.
		/// </summary>
		private static object Get(object src, string strName,BindingFlags type)
		{
			bool isType = src is Type;
			System.Type t = isType?(System.Type)src:src.GetType();		
			// DeclaredOnly means inherited members are not found.
			BindingFlags flags = BindingFlags.DeclaredOnly|BindingFlags.Public|BindingFlags.NonPublic|(isType?BindingFlags.Static:BindingFlags.Instance)|type;
			return t.InvokeMember(strName,flags,null,isType?null:src,null);
		}

		public static object GetProperty(object src, string strName)
		{
			return Get(src,strName,BindingFlags.GetProperty);
		}

		public static object GetField(object src, string strName)
		{
			return Get(src,strName,BindingFlags.GetField);
		}
	}
}
