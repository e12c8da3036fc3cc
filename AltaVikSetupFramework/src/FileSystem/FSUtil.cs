using System;
using System.IO;
using AltaVik.SetupInterop.Managed;
using AltaVik.SetupFramework.Log;

namespace AltaVik.SetupFramework.FileSystem
{
	public class FSUtil
	{

		/// <summary>
		/// Sets acces rights for folder
		/// </summary>
		/// <param name="strUserName"></param>
		/// <param name="strPath"></param>
		/// <returns></returns>
		public static int SetUserRights(string strUserName, string strPath)
		{
			return FileSystemUtil.SetAllAccessForUserOnFolder(strUserName, strPath);
		}

		/// <summary>
		/// Returns the folder where executing assembly is located
		/// </summary>
		/// <returns></returns>
		public static string GetCurrentLocation()
		{
			try
			{
				System.Reflection.Assembly a = System.Reflection.Assembly.GetEntryAssembly();
				if(a != null)
				{
					string loc = a.Location;
					return Path.GetDirectoryName(loc);
				}
			}
			catch{}// nothing to do here since it is expected to put every
				   // single thing needed in exception handler!
			return AppDomain.CurrentDomain.BaseDirectory;
		}

		/// <summary>
		/// Writes the text  in a text file 
		/// </summary>
		/// <param name="fileName"></param>
		/// <param name="message"></param>
		/// <returns></returns>
		public static bool WriteTextToFile(string fileName, string message)
		{
			bool bRes = false;
			StreamWriter sw = null;
			try
			{
				sw = new StreamWriter(fileName, false);
				sw.WriteLine(message);
				sw.Flush();
				bRes = true;
			}
			catch
			{
				bRes = false;
			}
			finally
			{
				if (sw != null)
				{
					sw.Close();
				}
			}
			return bRes;
		}

		/// <summary>
		/// Copyes the directory and its subdirectories in another directory
		/// </summary>
		/// <param name="srcFolder"></param>
		/// <param name="destFolder"></param>
		public static void CopyFolderContents(string srcFolder, string destFolder)
		{
			DirectoryInfo srcDir = new DirectoryInfo(srcFolder);
			FileSystemInfo[] fsi = srcDir.GetFileSystemInfos();
			if (!Directory.Exists(destFolder))
			{
				Directory.CreateDirectory(destFolder);
			}
			foreach(FileSystemInfo fi in fsi)
			{
				string destinationFile = Path.Combine(destFolder,fi.Name);
				if (fi is FileInfo)
				{
					string dest = Path.GetDirectoryName(destinationFile);
					InstallLog.Write(string.Format("copying in {0} from  {1}", destinationFile, fi.FullName));
					if (!Directory.Exists(dest))
						Directory.CreateDirectory(dest);

					if (!File.Exists(destinationFile))
						File.Copy(fi.FullName, destinationFile);
					
					FileAttributes attr = File.GetAttributes(destinationFile);
					// Remove readonly attribute
					if ((attr & FileAttributes.ReadOnly) == FileAttributes.ReadOnly || (attr & FileAttributes.System) == FileAttributes.System)
					{
						File.SetAttributes(destinationFile, FileAttributes.Normal);
					}
				}
				else
				{
					if (!Directory.Exists(fi.FullName))
					{
						Directory.CreateDirectory(fi.FullName);
					}

					CopyFolderContents(fi.FullName, destinationFile);
				}
			}
		}

		/// <summary>
		/// Delete file or folder with next reboot if the normal route doesn't work
		/// </summary>
		/// <param name="fileOrFolder"></param>
		public static void DeleteWithReboot(string fileOrFolder)
		{
			FileSystemUtil.DeleteFileWithReboot(fileOrFolder);
		}

		/// <summary>
		/// Reboots the current machine using operating system default timeout
		/// </summary>
		/// <returns></returns>
		public static int Reboot()
		{
			return FileSystemUtil.Reboot();
		}

		/// <summary>
		/// Returns the system temp folder
		/// </summary>
		/// <returns></returns>
		public static string GetSystemTempFolder()
		{	
			string winRoot = System.Environment.GetEnvironmentVariable("windir");
			return Path.Combine(winRoot, "Temp");			
		}

		/// <summary>
		/// Returns the full path for a folder relative to the %WINDIR% folder
		/// </summary>
		/// <param name="strRelativePath"></param>
		/// <returns></returns>
		public static string GetFRMWFolder(string strRelativePath)
		{
			string winRoot = System.Environment.GetEnvironmentVariable("windir");
			return Path.Combine(winRoot, strRelativePath).Replace(Path.AltDirectorySeparatorChar.ToString(), Path.DirectorySeparatorChar.ToString());
		}

		public static bool FileExists(string beginSearchFolder, ref string fileName)
		{
			DirectoryInfo srcDir = new DirectoryInfo(beginSearchFolder);
			FileSystemInfo[] fsi = srcDir.GetFileSystemInfos();

			foreach(FileSystemInfo fi in fsi)
			{
				if (fi is FileInfo && fi.Name.ToLower() == fileName.ToLower())
				{
					return true;
				}
				if (fi is DirectoryInfo && FSUtil.FileExists(fi.FullName, ref fileName))
				{
					return true;
				}
			}
			return false;
		}

		public static bool DeleteLockedFile(string fileName, string trashFolder)
		{
			int i;
			for (i = 0; File.Exists(fileName) && i < 5; i++)
			{
				try
				{
					File.SetAttributes(fileName, FileAttributes.Normal);
					InstallLog.Write(string.Format("Deleting file {0} deleted at attempt number {1}.", fileName, i));
					File.Delete(fileName);
					InstallLog.Write(string.Format("File {0} deleted at attempt number {1}.", fileName, i));
				}
				catch (System.UnauthorizedAccessException e)
				{
					InstallLog.Write(string.Format("Retry no. {0} trying to delete file {1}. UnauthorizedAccessException : {2} |||| {3}.",i,fileName,e.Message, e.StackTrace));
					if (e.InnerException != null)
					{
						InstallLog.Write("**"+e.InnerException.Message+e.InnerException.StackTrace+e.InnerException.ToString());
					}
					System.Threading.Thread.Sleep(500);
				}
				catch (System.Exception e)
				{
					InstallLog.Write(string.Format("Retry no. {0} trying to delete file {1}. Exception : {2} |||| {3}.",i, fileName,e.Message, e.StackTrace));
					if (e.InnerException != null)
					{
						InstallLog.Write("**"+e.InnerException.Message+e.InnerException.StackTrace+e.InnerException.ToString());
					}
					System.Threading.Thread.Sleep(500);
				}
			}

			if (File.Exists(fileName))
			{
				try
				{
					string file = Path.GetFileName(fileName);
					if (!Directory.Exists(trashFolder))
					{
						Directory.CreateDirectory(trashFolder);
					}
					string dest = Path.Combine(trashFolder, file) + System.Guid.NewGuid().ToString() + ".OLD";
					File.Move(fileName, dest);
					DeleteWithReboot(dest);
					return true;
				}
				catch (Exception e)
				{
					InstallLog.Write(string.Format("Error while trying to move/DeleteWithReboot file {0} ({1} || {2}).",fileName, e.Message,e.StackTrace));
					return false;
				}
			}
			else if (File.Exists(fileName))
			{
				return false;
			}
			return true;
		}

		public static void DeleteFolderContents(string folder, string trashFolder)
		{
			if (Directory.Exists(folder))
			{
				DirectoryInfo srcDir = new DirectoryInfo(folder);
				FileSystemInfo[] fsi = srcDir.GetFileSystemInfos();
				
				foreach(FileSystemInfo fi in fsi)
				{
					if (fi is FileInfo)
					{						
						// Remove readonly attribute which would not allow the file to be moved
						// in the temp folder
						fi.Attributes = FileAttributes.Normal;

						DeleteLockedFile(fi.FullName, trashFolder);
					}
					if (fi is DirectoryInfo)
					{						
						DeleteFolderContents(fi.FullName, trashFolder);
					}

				}
				Directory.Delete(folder, true);
			}
		}
	}
}
