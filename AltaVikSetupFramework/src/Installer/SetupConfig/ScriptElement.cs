/*
 * Describes one SQL script entry and runs it by starting the configured database tool as a hidden
 * child process. Each Run raises a setup event and builds the tool's command line from
 * DataBaseElement settings. It then reads the tool's output, waits for it to exit, and throws with
 * a password-masked argument list on a non-zero exit code unless DontThrowOnError is set. A script
 * named CreateDataBase.sql, matched without regard to case, is skipped when the database already
 * exists. Otherwise a CREATE DATABASE query against master is sent in place of the script file.
 */
using System;
using System.Xml;
using System.Diagnostics;
using System.IO;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using AltaVik.SetupFramework.SqlSvr;
using AltaVik.SetupFramework.FileSystem;
using AltaVik.SetupFramework.Log;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for ScriptElement.
	/// </summary>
	public class ScriptElement : XmlConfigElement
	{
		private IXmlConfigElement		_parent;

		public override string TagName
		{
			get { return "Script";}
			set { }
		}

		#region xmlconfigelement implementation

		public override void SaveToXml(ref XmlNode parentNode)
		{

		}

		public override string XmlString
		{
			get
			{
				return string.Format("<{0} {1} ></{0}>", TagName, FlushAttributes());
			}
		}

		public override void LoadFromXml (XmlNode node)
		{
			LoadAttributes(node);
		}

		public override XmlNode ConfigNode
		{
			get { return null;}
		}

		public override XmlDocument ConfigXmlDocument
		{
			get { return _parent.ConfigXmlDocument; }
			set {}
		}

		public override IXmlConfigElement Parent
		{
			get { return _parent; }
			set { _parent = value; }
		}

		#endregion xmlelement implementation

		#region properties

		public string Name
		{
			get { return GetAttribute("name"); }
		}

		public bool DontThrowOnError
		{
			get 
			{ 
				// Missing, empty or unparsable text gives false, so failures throw by default.
				string dont = GetAttribute("DontThrowOnError");
				if(dont==null || dont.Length==0)
					return false;
				else
				{
					try
					{
						return bool.Parse(dont);
					}
					catch
					{
						return false;
					}
				}
			}
		}

		#endregion properties

		/// <summary>
		/// Executes the script present in this version
		/// </summary>
		/// <param name="db">The firstversion of the DataBase, which contains the server attributes where this script needs to be executed</param>
		public void Run(DataBaseElement db)
		{
			// raises event to inform of the script about to execute
			SetupConfigEventArgs args = new SetupConfigEventArgs();
			args.TagName = Name;
			// Raised before the existence check, so listeners are told about the script even when
			// it is then skipped.
			RaiseSetupEvent(this,args);

			// builds the path of the script to execute
			string script = System.IO.Path.Combine(FSUtil.GetCurrentLocation(),"database" + Path.DirectorySeparatorChar + "Versions");
			// Resolves to database/Versions/<Name> under the current location. The file is only
			// passed to the tool, never opened here.
			script = System.IO.Path.Combine(script,Name);

			string dataTool = db.DatabaseTool;

            // The existence check connects to master, because the target database may not exist
            // yet.
            if (Name.ToLower()=="CreateDataBase.sql".ToLower() && 
                SqlServerUtil.CheckIfDataBaseExists(db.GetSqlConnectionString(true),db.Name))
                return;
			
			// Shell execution is turned off, which redirecting standard output requires. Standard
			// error is not captured, so only standard output reaches the log.
			ProcessStartInfo originalPsi = new ProcessStartInfo(dataTool);
			originalPsi.UseShellExecute = false;
			originalPsi.RedirectStandardError = false;
			originalPsi.RedirectStandardOutput = true;
			originalPsi.CreateNoWindow = true;
			originalPsi.WindowStyle = ProcessWindowStyle.Hidden;

			// Every value goes inside double quotes after its embedded quotes are escaped. For
			// example, server SRV and database Sales give -S "SRV" -d "Sales" followed by -i and
			// the quoted script path.
			originalPsi.Arguments = "-b -S " + '"' + EscapeArgument(db.Server) + '"' + " ";
			if(Name.ToLower()=="CreateDataBase.sql".ToLower())
			{
				originalPsi.Arguments += "-d master ";
				// The name is escaped twice, first for the bracketed identifier and then for the
				// command line. For example, a]b becomes [a]]b].
				string create = string.Format("\"CREATE DATABASE [{0}] COLLATE SQL_Latin1_General_CP1_CI_AS",EscapeArgument(EscapeIdentifier(db.Name))) + '"';
				originalPsi.Arguments += "-Q " + create + " ";
			}
			else
			{
				originalPsi.Arguments +=	"-d "+ '"' + EscapeArgument(db.Name) + '"' + " ";
				originalPsi.Arguments +=	" -i "+ '"' + EscapeArgument(script)+ '"'  + " ";
			}
			
            string passwordArgument = null;
            if (!db.NTAuth)
            {
                originalPsi.Arguments += "-U " + '"' + EscapeArgument(db.User) + '"' + " ";
                // Kept as its own string so that HidePassword can replace exactly this substring
                // in the error message.
                passwordArgument = "-P " + '"' + EscapeArgument(db.Password) + '"' + " ";
                originalPsi.Arguments += passwordArgument;
            }
            else
            {
                originalPsi.Arguments += "-E ";
            }


			Process originalProc = Process.Start(originalPsi);

			string output = "";
			
			try
			{
				// Output is read to the end before WaitForExit, so a child filling the pipe cannot
				// block while this process waits. A read failure leaves the output empty.
				output = originalProc.StandardOutput.ReadToEnd();
			}
			catch
			{
			}

			originalProc.WaitForExit();
			// When DontThrowOnError is true, a failed exit is ignored without logging.
			if(originalProc.ExitCode!=0 && !DontThrowOnError)
			{
				try
				{
					// Logging failures are swallowed so that they cannot replace the script error
					// thrown next.
					InstallLog.Write("OSQL.EXE EXIT CODE: "+ originalProc.ExitCode.ToString());
					InstallLog.Write("OSQL.EXE OUTPUT: "+ output);
				}
				catch
				{}

				throw new Exception("Script "+ Name +" could not be executed. Arguments used : " + HidePassword(originalPsi.Arguments, passwordArgument));
			}

			if(Name.ToLower()=="CreateDataBase.sql".ToLower())
			{
				// The new database is reached through its own connection string, not master, once
				// creation has succeeded.
				SqlServerUtil.TryPutDBOnline(db.GetSqlConnectionString(false));
			}
			
		}

        /// <summary>
        /// Works like Run(db), but takes only the tool path from scriptsDB and all server, database
        /// and login values from targetDB. It does not call TryPutDBOnline after creating a
        /// database.
        /// </summary>
        public void Run(DataBaseElement scriptsDB, DataBaseElement targetDB)
		{
			// raises event to inform of the script about to execute
			SetupConfigEventArgs args = new SetupConfigEventArgs();
			args.TagName = Name;
			RaiseSetupEvent(this,args);

			// builds the path of the script to execute
			string script = System.IO.Path.Combine(FSUtil.GetCurrentLocation(),"database" + Path.DirectorySeparatorChar + "Versions");
			script = System.IO.Path.Combine(script,Name);

			string dataTool = scriptsDB.DatabaseTool;
            
			if (Name.ToLower()=="CreateDataBase.sql".ToLower() && 
                    SqlServerUtil.CheckIfDataBaseExists(targetDB.GetSqlConnectionString(true),targetDB.Name))
				return;
			
			ProcessStartInfo originalPsi = new ProcessStartInfo(dataTool);
			originalPsi.UseShellExecute = false;
			originalPsi.RedirectStandardError = false;
			originalPsi.RedirectStandardOutput = true;
			originalPsi.CreateNoWindow = true;
			originalPsi.WindowStyle = ProcessWindowStyle.Hidden;

			originalPsi.Arguments = "-b -S " + '"' + EscapeArgument(targetDB.Server) + '"' + " ";
			if(Name.ToLower() == "CreateDataBase.sql".ToLower())
			{
				originalPsi.Arguments += "-d master ";
				string create = string.Format("\"CREATE DATABASE [{0}] COLLATE SQL_Latin1_General_CP1_CI_AS",EscapeArgument(EscapeIdentifier(targetDB.Name))) + '"';
				originalPsi.Arguments += "-Q " + create + " ";
			}
			else
			{
				originalPsi.Arguments +=	"-d "+ '"' + EscapeArgument(targetDB.Name) + '"' + " ";
				originalPsi.Arguments +=	" -i "+ '"' + EscapeArgument(script)+ '"'  + " ";
			}

            string passwordArgument = null;
            if (!targetDB.NTAuth)
            {
                originalPsi.Arguments += "-U " + '"' + EscapeArgument(targetDB.User) + '"' + " ";
                passwordArgument = "-P " + '"' + EscapeArgument(targetDB.Password) + '"' + " ";
                originalPsi.Arguments += passwordArgument;
            }
            else
            {
                originalPsi.Arguments += "-E ";
            }

			Process originalProc = Process.Start(originalPsi);

			string output = "";
			
			try
			{
				output = originalProc.StandardOutput.ReadToEnd();
			}
			catch
			{
			}

			originalProc.WaitForExit();
			if(originalProc.ExitCode!=0 && !DontThrowOnError)
			{
				try
				{
					InstallLog.Write("OSQL.EXE EXIT CODE: " + originalProc.ExitCode.ToString());
					InstallLog.Write("OSQL.EXE OUTPUT: " + output);
				}
				catch
				{}

				throw new Exception("Script " + Name + " could not be executed. Arguments used : " + HidePassword(originalPsi.Arguments, passwordArgument));
			}
			
		}

		private static string EscapeIdentifier(string name)
		{
			if(name==null)
				return name;
			// Doubles each closing bracket so that the name stays inside a [ ] identifier. Null
			// passes through.
			return name.Replace("]", "]]");
		}

		private static string EscapeArgument(string value)
		{
			if(value==null)
				return value;
			// Puts a backslash before each double quote so that the value stays inside its quoted
			// argument; for example, my"pw becomes my\"pw. Null passes through, and concatenation
			// then turns it into an empty quoted argument.
			return value.Replace("\"", "\\\"");
		}

		private static string HidePassword(string arguments, string passwordArgument)
		{
			if(arguments==null || passwordArgument==null || passwordArgument.Length==0)
				return arguments;
			// Replaces the exact -P argument with -P *****. With Windows authentication there is
			// no password argument, so the text is returned unchanged.
			return arguments.Replace(passwordArgument, "-P ***** ");
		}
	}
}
