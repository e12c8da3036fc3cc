/*
 * Reports the running Windows version as a coarse enum and whether the current user is an
 * administrator. Because the constructor is private, GetCurrentWindowsVersion is the only way to
 * get an instance.
 */
using System;

using System.Security.Principal;

namespace AltaVik.SetupFramework.WindowsOS
{
	/// <summary>
	/// A wrapper class about the OS Info
	/// </summary>
	public class OSInfo	
	{
		public enum WindowsVersion
		{
			VERSION_NOT_SUPPORTED,
			VERSION_WIN_NT4,
			VERSION_WIN_2K3,
			VERSION_WIN_XP,
			VERSION_WIN_2000,
		};
		
		private WindowsVersion  _ver ;
		
		private OSInfo()
		{}

		public WindowsVersion   WinOsVersion{ get { return _ver; } }

		public static OSInfo  GetCurrentWindowsVersion()
		{
			OSInfo info = new OSInfo();
			OperatingSystem os = Environment.OSVersion;
			WindowsVersion  ver = GetWinVer(os.Version.Major,os.Version.Minor);		
			info._ver = ver;
			return info;
		}

		public static bool  IsUserAdministrator
		{
			get
			{
				WindowsIdentity identity = WindowsIdentity.GetCurrent();
	            WindowsPrincipal principal = new WindowsPrincipal(identity);
		        // True when the process's current Windows identity is in the built-in
		        // Administrators role.
		        if (principal.IsInRole(WindowsBuiltInRole.Administrator))
	        	    return true;
		        else
			        return false;
			}
		}

		private static WindowsVersion  GetWinVer(int major,int minor)
		{
			// Only versions 4.0, 5.0, 5.1 and 5.2 are recognised. Any other version, such as 6.1,
			// returns VERSION_NOT_SUPPORTED.
			if(major == 4 && minor == 0) return WindowsVersion.VERSION_WIN_NT4;
			if(major == 5 && minor == 0) return WindowsVersion.VERSION_WIN_2000;
			if(major == 5 && minor == 1) return WindowsVersion.VERSION_WIN_XP;
			if(major == 5 && minor == 2) return WindowsVersion.VERSION_WIN_2K3;
	
			return WindowsVersion.VERSION_NOT_SUPPORTED;
		}
	}
}
