/*
 * Appends one status line per call to Logs/DiagnosticLog.log under the application root, e.g.
 * Write("Check", true) adds "Check.....OK".
 */
using AltaVik.SetupFramework.Installer;
using System;
using System.IO;
using AltaVik.SetupFramework.Log;

namespace AltaVik.SetupFramework.Log
{
	/// <summary>
	/// Summary description for DiagnosticLog.
	/// </summary>
	public class DiagnosticLog
	{
		private const string DIAG_LOG_PATH = "Logs\\DiagnosticLog.log";

		private static string GetFileName()
        {
            string location = Storage.AppRootPath;
            // Backslashes in the constant become the platform separator before combining.
            location = Path.Combine(location, DIAG_LOG_PATH.Replace('\\', Path.DirectorySeparatorChar));
            return(location);
        }

		public static void Write(string diagMessage, bool success)
        {
            StreamWriter sw = null;
			try
            {
                sw = new StreamWriter(GetFileName(), true);
                string message = diagMessage + "....." + (success == true ? "OK" : "FAILED");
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

        public static void Write(string diagMessage, Exception ex)
        {
        }
	}
}
