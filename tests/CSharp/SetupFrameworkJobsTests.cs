/*
 * Exercises the setup framework's installer jobs end to end: copying and removing application
 * files, running version scripts through the osql tool against the local SQL Server, backing up a
 * database, the Rijndael round trip and the exit code of the packaged setup example. The
 * constructor lays out database/tool and database/Versions under FSUtil.GetCurrentLocation and
 * copies the tool and a schema script into them. Each test writes its own Config.xml into a fresh
 * temp folder and loads it through SetupConfiguration.LoadFromLog. Tests that touch the database
 * call EnsureSqlServer first and drop what they create in finally blocks.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Text;
using AltaVik.SetupFramework.Crypto;
using AltaVik.SetupFramework.FileSystem;
using AltaVik.SetupFramework.Installer;
using AltaVik.SetupFramework.Installer.SetupConfig;
using AltaVik.SetupFramework.SqlSvr;
using Xunit;

namespace WelleRio.Tests.CSharp
{
	/// <summary>
	/// The setup framework's jobs through its own calls: application files installed and removed,
	/// version scripts run through the SQL tool (stubs/Osql) against the SQL Server stand-in, backup,
	/// MyRijndael, and the error paths. The kit (database/tool, database/Versions, win/) is laid out
	/// beside the entry assembly, where the framework looks for it.
	/// </summary>
	public class SetupFrameworkJobsTests : IDisposable
	{
		/// <summary>
		/// The host,port form makes clients connect to port 14333 on loopback.
		/// </summary>
		private const string Server = "127.0.0.1,14333";
		/// <summary>
		/// Resolved once per type, and every stub, build and script path is taken relative to it.
		/// </summary>
		private static readonly string Repo = FindRepo();
		/// <summary>
		/// The kit root is shared by all tests and instances, and Dispose does not clean it, so
		/// tests that add files there delete them themselves.
		/// </summary>
		private readonly string _kit = FSUtil.GetCurrentLocation();
		/// <summary>
		/// Eight hex characters from a GUID keep database, application and script names distinct
		/// between test instances and reruns.
		/// </summary>
		private readonly string _id = Guid.NewGuid().ToString("N").Substring(0, 8);
		/// <summary>
		/// This temp folder serves as the install rootfolder and is the only thing Dispose deletes.
		/// </summary>
		private readonly string _dir = Path.Combine(Path.GetTempPath(), "welleRio-setupjobs-" + Guid.NewGuid().ToString("N"));

		public SetupFrameworkJobsTests()
		{
			Directory.CreateDirectory(_dir);
			Directory.CreateDirectory(Path.Combine(_kit, "database", "tool"));
			Directory.CreateDirectory(Path.Combine(_kit, "database", "Versions"));
			// Overwrite is on, so a rerun over an existing kit does not fail on the copy.
			File.Copy(Path.Combine(Repo, "stubs", "Osql", "bin", "osql.exe"), Path.Combine(_kit, "database", "tool", "osql.exe"), true);
			File.Copy(Path.Combine(Repo, "WelleRioLogin", "src", "script.sql"), Path.Combine(_kit, "database", "Versions", "script.sql"), true);
		}

		public void Dispose()
		{
			Directory.Delete(_dir, true);
		}

		private static string FindRepo()
		{
			string dir = AppDomain.CurrentDomain.BaseDirectory;
			// Walks up parent folders until one holds the solution file, which assumes the tests
			// run from a build output below the repository root.
			while (!File.Exists(Path.Combine(dir, "WelleRio.sln")))
				dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
			return dir;
		}

		// Starts the SQL Server stand-in when nothing listens on its port yet (as .ci/run does).
		private static void EnsureSqlServer()
		{
			// Waits for the script to exit, so the server is up before the caller connects.
			Process.Start(new ProcessStartInfo("bash", "\"" + Path.Combine(Repo, "stubs", "SqlServer", "start.sh") + "\"") { UseShellExecute = false }).WaitForExit();
		}

		private SetupConfiguration LoadConfig(string dbName, string scripts, bool withVersions = true)
		{
			// Declares one win application with two files, one at its root and one under docs.
			// When withVersions is false, the whole DBVersions element is left out. The scripts
			// argument is inserted as raw Script elements.
			string xml = "<Configuration><Install/><Applications rootfolder=\"" + _dir + "\" rootsite=\"\">" +
				"<Application name=\"App" + _id + "\" type=\"win\" action=\"START_INSTALL\"><Files>" +
				"<File name=\"App.exe.config\" location=\"\" type=\"config\" action=\"Default\"/>" +
				"<File name=\"Help.txt\" location=\"docs\" type=\"misc\" action=\"Default\"/>" +
				"</Files></Application></Applications>" +
				"<DataBase name=\"" + dbName + "\" server=\"" + Server + "\" user=\"sa\" password=\"WelleRio#1\" ntauth=\"false\" version=\"1\" tool=\"osql.exe\">" +
				(withVersions ? "<DBVersions><DBVersion number=\"1\"><Scripts>" + scripts + "</Scripts></DBVersion></DBVersions>" : "") +
				"</DataBase></Configuration>";
			string path = Path.Combine(_dir, "Config.xml");
			File.WriteAllText(path, xml);
			return SetupConfiguration.LoadFromLog(path);
		}

		private static DBVersionElement FirstVersion(SetupConfiguration config)
		{
			// Returns the first version or null; the XML from LoadConfig declares exactly one,
			// number 1.
			foreach (DBVersionElement version in config._database.Versions)
				return version;
			return null;
		}

		[Fact]
		public void VersionScriptCreatesTheSchemaInANewDatabase()
		{
			EnsureSqlServer();
			// CreateDataBase.sql is listed before script.sql so that the database exists before
			// the schema script runs in it.
			SetupConfiguration config = LoadConfig("setupjobs" + _id, "<Script name=\"CreateDataBase.sql\"/><Script name=\"script.sql\"/>");
			DataBaseElement db = config._database;

			FirstVersion(config).Install();
			try
			{
				// The true connection string is used for server-level exists and drop calls, and
				// the false one for queries inside the new database.
				Assert.True(SqlServerUtil.CheckIfDataBaseExists(db.GetSqlConnectionString(true), db.Name));
				using (SqlConnection conn = new SqlConnection(db.GetSqlConnectionString(false)))
				using (SqlCommand cmd = new SqlCommand("SELECT mntDatabaseVersion from mntConfiguration", conn))
				{
					conn.Open();
					// The value is not asserted; the query running without an exception shows that
					// the table and column were created.
					cmd.ExecuteScalar();
				}
			}
			finally
			{
				SqlServerUtil.DropDatabase(db.GetSqlConnectionString(true), db.Name);
			}
		}

		[Fact]
		public void AScriptWithAnErrorMakesRunFailUnlessDontThrowOnError()
		{
			EnsureSqlServer();
			string script = "broken" + _id + ".sql";
			// The table name carries the unique suffix, so it cannot exist and osql reports an
			// error.
			File.WriteAllText(Path.Combine(_kit, "database", "Versions", script), "SELECT * FROM NoSuchTable" + _id + "\n");
			try
			{
				// Using master means no database has to be created; the same failing file is
				// listed twice, the second time with DontThrowOnError.
				SetupConfiguration config = LoadConfig("master", "<Script name=\"" + script + "\"/><Script name=\"" + script + "\" DontThrowOnError=\"true\"/>");
				ScriptElement[] scripts = new ScriptElement[2];
				int i = 0;
				// Collects both scripts in their declared order.
				foreach (ScriptElement s in FirstVersion(config).Scripts)
					scripts[i++] = s;

				Exception e = Assert.ThrowsAny<Exception>(() => scripts[0].Run(config._database));
				Assert.StartsWith("Script " + script + " could not be executed.", e.Message);
				// The failure message must not echo the configured password.
				Assert.DoesNotContain("WelleRio#1", e.Message);
				// The same failing script must return normally once DontThrowOnError is set.
				scripts[1].Run(config._database);
			}
			finally
			{
				File.Delete(Path.Combine(_kit, "database", "Versions", script));
			}
		}

		[Fact]
		public void HandleApplicationCopiesTheFilesAndRemovalTakesThemAway()
		{
			SetupConfiguration config = LoadConfig("unused", "");
			ApplicationElement app = config._applications.GetApplication("App" + _id);
			// The installer copies from the kit under the application's relative folder, so the
			// test writes the source files there.
			string source = Path.Combine(_kit, app.RelativeApplicationFolder);
			Directory.CreateDirectory(Path.Combine(source, "docs"));
			File.WriteAllText(Path.Combine(source, "App.exe.config"), "<configuration/>");
			File.WriteAllText(Path.Combine(source, "docs", "Help.txt"), "help");
			try
			{
				ConfigElementHandler.HandleApplication(app);
				// The files land under rootfolder/win/App<id>, following the application type
				// "win", with the docs location kept as a subfolder.
				Assert.Equal("<configuration/>", File.ReadAllText(Path.Combine(_dir, "win", "App" + _id, "App.exe.config")));
				Assert.Equal("help", File.ReadAllText(Path.Combine(_dir, "win", "App" + _id, "docs", "Help.txt")));

				app.ApplicationAction = StartType.START_REMOVE;
				ConfigElementHandler.HandleApplication(app);
				// Removal deletes the whole installed folder, not just the two listed files.
				Assert.False(Directory.Exists(app.NewApplicationFolder));
			}
			finally
			{
				Directory.Delete(source, true);
			}
		}

		[Fact]
		public void BackupDatabaseLeavesABackupFile()
		{
			EnsureSqlServer();
			DataBaseElement db = LoadConfig("setupbak" + _id, "")._database;
			string backup = Path.Combine(_dir, db.Name + ".bak");
			SqlServerUtil.CreateDatabase(db.GetSqlConnectionString(true), db.Name);
			try
			{
				// BackupDatabase returns the path it wrote to, and the file sits in the temp
				// folder, so Dispose removes it.
				Assert.Equal(backup, SqlServerUtil.BackupDatabase(db.GetSqlConnectionString(false), db.Name, backup));
				Assert.True(new FileInfo(backup).Length > 0);
			}
			finally
			{
				SqlServerUtil.DropDatabase(db.GetSqlConnectionString(true), db.Name);
			}
		}

		[Fact]
		public void MyRijndaelDecryptsWhatItEncrypted()
		{
			byte[] message = Encoding.Unicode.GetBytes("welleRio password 1");
			MyRijndael encryptor = new MyRijndael();
			encryptor.Encrypt(message);

			MyRijndael decryptor = new MyRijndael();
			// A fresh instance decrypts using only the encryptor's IV and Key.
			decryptor.Decrypt(encryptor.Encrypted, encryptor.IV, encryptor.Key);

			Assert.Equal(message, decryptor.Decrypted);

			// CEncryptString returns Base64 text, hence the FromBase64String before decrypting.
			string encrypted = encryptor.CEncryptString("welleRio password 1", encryptor.IV, encryptor.Key);
			decryptor.Decrypt(Convert.FromBase64String(encrypted), encryptor.IV, encryptor.Key);
			Assert.Equal(message, decryptor.Decrypted);
		}

		[Fact]
		public void TheSetupExampleReportsAMissingApplicationFileAndEndsWithCode1()
		{
			string kit = Path.Combine(_dir, "SetupExample");
			Process.Start("cp", "-r \"" + Path.Combine(Repo, "build", "SetupExample") + "\" \"" + kit + "\"").WaitForExit();
			// Removing a file the example expects makes its setup fail in a known way.
			File.Delete(Path.Combine(kit, "win", "WelleRio", "script.sql"));
			ProcessStartInfo psi = new ProcessStartInfo("mono", "SetupExample.exe \"" + Path.Combine(_dir, "target") + "\"") { UseShellExecute = false, WorkingDirectory = kit, RedirectStandardError = true };
			using (Process p = Process.Start(psi))
			{
				// Reads stderr to the end before WaitForExit, so a full pipe cannot stall the
				// child process.
				string error = p.StandardError.ReadToEnd();
				p.WaitForExit();
				Assert.Equal(1, p.ExitCode);
				// After trimming, stderr must hold exactly this one line.
				Assert.Equal("Setup failed: Could not find file \"" + Path.Combine(kit, "win", "WelleRio", "script.sql") + "\"", error.Trim());
			}
		}

		[Fact]
		public void AConfigWithoutDBVersionsFailsToLoad()
		{
			// Without DBVersions, loading fails inside the loader with a NullReferenceException.
			Assert.Throws<NullReferenceException>(() => LoadConfig("welleRio", "", false));
		}
	}
}
