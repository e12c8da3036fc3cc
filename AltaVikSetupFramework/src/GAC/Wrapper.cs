/*
 * Reaches the GAC through the Fusion type inside the framework's mscorcfg configuration assembly,
 * calling its static members by name through reflection. The static constructor resolves that type
 * once. Each wrapper method then invokes one member on it and casts the result to the expected
 * type. SaveMethods writes the type's static method signatures to an XML file for inspection.
 */
using System;
using System.Xml;
using System.Reflection;
using System.Collections;


namespace AltaVik.SetupFramework.GAC 
{    
	/// <summary>
	/// This class has some wrapper functions making direct call assembly.
	/// </summary>
	public class Wrapper
	{
		static Type FusionType;

		static Wrapper()
		{	
			// The assembly is loaded by its full strong name. If this load throws, every later use
			// of Wrapper throws TypeInitializationException. If the type name is not found,
			// FusionType stays null.
			Assembly asm = Assembly.Load("mscorcfg, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");
			FusionType = asm.GetType("Microsoft.CLRAdmin.Fusion");
		}

		public static ArrayList  GetGacAssemblies()
		{
			// NonPublic is included so private static members are reachable. InvokeMember wraps
			// any exception thrown by the target method in TargetInvocationException.
			BindingFlags flags =  BindingFlags.DeclaredOnly|BindingFlags.Static|
				BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.InvokeMethod;
	
			return (ArrayList)FusionType.InvokeMember("ReadFusionCache",flags,null,null,null);
		}

		public static bool RemoveAssemblyFromGac(object assemInfo)
		{
			object[] objs = new object[]{assemInfo};
			BindingFlags flags =  BindingFlags.DeclaredOnly|BindingFlags.Static|
				BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.InvokeMethod;

			return (bool)FusionType.InvokeMember("RemoveAssemblyFromGac",flags,null,null,objs);
		}

		public static int AddAssemblytoGac(string assemFile)
		{
			object[] objs = new object[]{assemFile};

			BindingFlags flags =  BindingFlags.DeclaredOnly|BindingFlags.Static|
				BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.InvokeMethod;

            return (int)FusionType.InvokeMember("AddAssemblytoGac", flags, null, null,objs);
		}
		
		public static void SaveMethods(string filepath)
		{
			BindingFlags flags =  BindingFlags.DeclaredOnly|BindingFlags.Static|
				BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.InvokeMethod;

			// Only static methods declared on the type itself are listed, both public and
			// non-public.
			MethodInfo[] methods = FusionType.GetMethods(flags);
			XmlDocument doc = new XmlDocument();
			doc.LoadXml("<ROOT></ROOT>");
			foreach(MethodInfo info in methods)
			{
				AddMethodNode(info,doc);
			}
			doc.Save(filepath);
		}

		private static XmlNode AddMethodNode(MethodInfo method,XmlDocument doc)
		{
			XmlNode root = doc["ROOT"].AppendChild(doc.CreateElement("Method"));
			XmlNode methodName = root.AppendChild(doc.CreateElement("MethodName"));
			methodName.InnerText = method.Name;

			XmlNode parameters = root.AppendChild(doc.CreateElement("Parameters"));
			ParameterInfo[] param = method.GetParameters();
			// A parameterless method gets an empty array here, which leaves an empty Parameters
			// element under its Method node.
			if(param != null )
			{
				foreach(ParameterInfo info in param)
				{
					XmlNode pInfo = parameters.AppendChild(doc.CreateElement("Parameter"));
					XmlNode pName = pInfo.AppendChild(doc.CreateElement("ParameterName"));
					pName.InnerText = info.Name;
					XmlNode pType = pInfo.AppendChild(doc.CreateElement("ParameterType"));
					pType.InnerText = info.ParameterType.ToString();
				}
			}

			XmlNode reType = root.AppendChild(doc.CreateElement("ReturnType"));
			reType.InnerText = method.ReturnType.ToString();

			return root;

		}
	}
}
