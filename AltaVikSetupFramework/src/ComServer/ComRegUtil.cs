/*
 * Registers and unregisters components on the local machine in four ways: native COM servers
 * through ComUtil, COM+ assemblies through RegistrationHelper, managed COM-visible assemblies
 * through RegistrationServices, and type libraries by launching regsvr32. The COM+ and managed
 * methods catch exceptions and return an int status instead. They use 0 for success, 1 when
 * registration services return false, and 2 for a caught exception.
 */
using System;
using System.Reflection;
using System.Diagnostics;
using System.EnterpriseServices;
using System.Runtime.InteropServices;

using AltaVik.SetupFramework.Log;
using AltaVik.SetupInterop.Managed;

namespace AltaVik.SetupFramework.ComServer
{
	/// <summary>
	/// Registration/Unregistration of Com+ Dlls, Mulitithreaded Dlls, and Tlb files.
	/// </summary>
	public class ComRegUtil	
	{
		public static  int RegisterComServer(string strDllPath)
		{
			return ComUtil.RegisterServer(strDllPath);
		}

		public static  int UnRegisterComServer(string strDllPath)	
		{
			return ComUtil.UnRegisterServer(strDllPath);
		}

		public static int InstallComPlus(string strDllPath)
		{
			RegistrationHelper helper = new RegistrationHelper();			
			//note that if the ApplicationName is empty or unspecified, the default value is the same as the friendlyName
			string appName="" , appDirectory=null;
			
            try
			{
				// FindOrCreateTargetApplication reuses an existing COM+ application with the
				// resolved name, or creates one if none exists. appName and appDirectory are
				// passed by ref so the helper can fill them in, but nothing reads them afterwards.
				helper.InstallAssembly(strDllPath,ref appName,null,ref appDirectory,InstallationFlags.FindOrCreateTargetApplication);				
				return 0;
			}
			catch(Exception ex)
			{
				// This failure is logged with its exception before returning 2. The other methods
				// return 2 without logging.
				InstallLog.Write(string.Format("Com+ registration for assembly {0} could not be done.",strDllPath) ,ex);
				return 2;
			}
		}
		
		public static int UnInstallComPlus(string strDllPath)
		{
			RegistrationHelper helper = new RegistrationHelper();
			try
			{
				helper.UninstallAssembly(strDllPath,null);
				return 0;
			}
			catch
			{
				return 2;
			}
		}

		public static int InstallManagedCom(string strDllPath)
		{
			try
			{
                Assembly assembly = Assembly.LoadFrom(strDllPath);
				RegistrationServices serv = new RegistrationServices();
				// SetCodeBase writes the file's path into the registration so COM clients can find
				// the assembly outside the GAC. A false result from RegisterAssembly maps to 1.
				if(serv.RegisterAssembly(assembly, AssemblyRegistrationFlags.SetCodeBase))    
					return   0;
				else
					return   1;
			}
			catch
			{
				return 2;
			}
		}

		public static int UnInstallManagedCom(string strDllPath)
		{
			try
			{
                Assembly assembly = Assembly.LoadFrom(strDllPath);
				RegistrationServices serv = new RegistrationServices();
				if(serv.UnregisterAssembly(assembly))    
					return  0;
				else
					return 1;
			}
			catch
			{
				return 2;
			}
		}

		public static int RegisterTypeLib(string strTlbPath)
		{			
            ProcessStartInfo info = new ProcessStartInfo("regsvr32.exe");
            info.Arguments = "/s \"" + strTlbPath + "\"";
			info.CreateNoWindow = true;
			info.WindowStyle =  ProcessWindowStyle.Hidden;
			// Process.Start returns as soon as regsvr32 is launched. The 0 returned therefore does
			// not reflect regsvr32's own result, and a failure to start throws out of the method.
			Process.Start(info);
			return 0;
		}
        
		public static int UnRegisterTypeLib(string strTlbPath)
		{
			ProcessStartInfo info = new ProcessStartInfo("regsvr32.exe");
            info.Arguments = "/s /u \"" + strTlbPath + "\"";
			info.CreateNoWindow = true;
			info.WindowStyle =  ProcessWindowStyle.Hidden;
			Process.Start(info);
            return 0;
        }
	}
}
