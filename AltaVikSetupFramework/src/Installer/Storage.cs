using AltaVik.SetupFramework.FileSystem;

namespace AltaVik.SetupFramework.Installer
{
	/// <summary>
	/// This is the global variable container class.
	/// </summary>
	public class Storage
	{
		static Storage()
		{
			// Resolved once at type load; AppRootPath resolves it again only if this gave null.
			appLocation = FSUtil.GetCurrentLocation();
		}

		private static string  appLocation  ;
		private static string  prevInstallLog;
		/// <summary>
		/// Defaults to false until something sets it; nothing here computes it.
		/// </summary>
		private static bool    isAppInstalled;
	
		public static string  AppRootPath
		{
			get
			{
				if(appLocation==null)
				{
					appLocation = FSUtil.GetCurrentLocation();
				}
				return appLocation;
			}
		}

		/// <summary>
		/// Specifies whether the app has been previously installed into the current location.
		/// </summary>                                                                     
		public static bool     IsAppInstalled
		{
			get
			{
				return isAppInstalled;
			}
			set
			{
				isAppInstalled=value;
			}
		}

		/// <summary>
		/// Path to previous app installation log file if exists . null otherwise.
		/// </summary>
		public static string   PreviousInstallLog
		{
			get
			{
				return prevInstallLog;
			}
			set
			{
				prevInstallLog = value;
			}
		}


	}
}
