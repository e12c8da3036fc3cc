/*
 * Appends lines to Logs/InstallLog.log under the application root, opening and closing the file on
 * every call so no handle stays open between writes. Each line ends with five dots, followed by OK
 * or FAILED when a status is given.
 */
using AltaVik.SetupFramework.Installer;
using System;
using System.IO;

namespace AltaVik.SetupFramework.Log
{
	/// <summary>
	/// Summary description for InstallLog.
	/// </summary>
	public class InstallLog
	{
		public const string INST_LOG_PATH = "Logs\\InstallLog.log";

		public static string GetFileName()
        {
            string location = Storage.AppRootPath;
            location = Path.Combine(location, INST_LOG_PATH.Replace('\\', Path.DirectorySeparatorChar));
            return(location);
        }

		public static void Write(string installMessage)
        {
            StreamWriter sw = null;
            try
            {
				sw = new StreamWriter(InstallLog.GetFileName(), true);
                string message = installMessage + ".....";
				sw.WriteLine(message);
				sw.Flush();
            }
            catch(Exception){}
            finally
            {
                if(sw != null)
                    sw.Close();
            }
        }

		public static void Write(string installMessage, bool success)
		{
            StreamWriter sw = null;
            try
            {
				sw = new StreamWriter(InstallLog.GetFileName(), true);
                string message = installMessage + "....." + (success == true ? "OK" : "FAILED");
				sw.WriteLine(message);
				sw.Flush();
            }
            catch(Exception){}
            finally
            {
                if(sw != null)
                    sw.Close();
            }
		}

        public static void Write(string installStep, Exception ex)
        {
			// ex must not be null, since this formatting runs outside any try. The text goes
			// through the failure overload, e.g. step Copy gives "ERROR: Copy: <message> ", then a
			// tab-indented line with the stack trace and ".....FAILED".
			string message = "ERROR: {0}: {1} {2} {3}";
            message = string.Format(message, installStep, ex.Message, "\r\n\t", ex.StackTrace);
			InstallLog.Write(message, false);
		}

		public InstallLog()
		{
		}
	}
}
