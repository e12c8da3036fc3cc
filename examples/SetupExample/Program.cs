// Example caller of AltaVik.SetupFramework: the part a setup program plays, no more.
// It loads Config.xml beside this exe, installs the WelleRio application's files into the target
// folder (argument 1, default Installed/ beside this exe), creates the welleRio database and runs its
// version script through the SQL tool in database/tool/, then reports the pre-upgrade checks and a
// backup of the database. The framework logs to Logs/ beside this exe.
using System;
using System.Collections.Specialized;
using System.IO;
using AltaVik.SetupFramework.Installer;
using AltaVik.SetupFramework.Installer.SetupConfig;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using AltaVik.SetupFramework.SqlSvr;

namespace SetupExample
{
	class Program
	{
		// The framework logs a failure and throws it to its caller: this is that caller.
		static int Main(string[] args)
		{
			try
			{
				Run(args);
				return 0;
			}
			catch (Exception e)
			{
				Console.Error.WriteLine("Setup failed: " + e.Message);
				return 1;
			}
		}

		static void Run(string[] args)
		{
			// The framework writes its logs into Logs/ but does not create it.
			Directory.CreateDirectory(Path.Combine(Storage.AppRootPath, "Logs"));

			SetupConfiguration config = SetupConfiguration.Load();
			config.OnSetupConfigEvent += delegate(IXmlConfigElement sender, SetupConfigEventArgs e) { Console.WriteLine("  " + e.TagName); };
			Console.WriteLine(config.SetupTitle + " " + config.Version);

			config._applications.RootFolder = Path.GetFullPath(args.Length > 0 ? args[0] : Path.Combine(Storage.AppRootPath, "Installed"));
			foreach (ApplicationElement app in config._applications)
			{
				app.ApplicationAction = StartType.START_INSTALL;
				ConfigElementHandler.HandleApplication(app);
				Console.WriteLine("Installed {0} into {1}", app.ApplicationName, app.NewApplicationFolder);
			}

			DataBaseElement db = config._database;
			string master = db.GetSqlConnectionString(true);
			string conn = db.GetSqlConnectionString(false);
			if (SqlServerUtil.CheckIfDataBaseExists(master, db.Name))
				Console.WriteLine("Database {0} exists already: its version scripts are not run again.", db.Name);
			else
			{
				foreach (DBVersionElement version in db.Versions)
				{
					version.Install();
					Console.WriteLine("Database {0} version {1} installed.", db.Name, version.Number);
				}
			}

			NameValueCollection free = SqlServerUtil.GetFreeSpace(master);
			foreach (string drive in free)
				Console.WriteLine("Free space on drive {0}: {1} MB", drive, free[drive]);
			Console.WriteLine("Database size: {0} MB", SqlServerUtil.GetDatabaseSpace(master, db.Name));
			string location = SqlServerUtil.GetDatabaseLocation(conn);
			Console.WriteLine("Database location: {0}", location);
			Console.WriteLine("Unlimited growth: {0}", SqlServerUtil.HasUnlimitedGrowth(conn));
			string backup = SqlServerUtil.BackupDatabase(conn, db.Name, Path.Combine(location, db.Name + ".bak"));
			Console.WriteLine("Backup written to {0}", backup);
			Console.WriteLine("Logs: {0}", Path.GetDirectoryName(AltaVik.SetupFramework.Log.InstallLog.GetFileName()));
		}
	}
}
