/*
 * Installs, repairs or removes one application described by an ApplicationElement, choosing the
 * path from its action and working through its list of FileElements. Each file's action string is
 * parsed into a FileAction. That value decides how the file is registered after copying (COM,
 * COM+, GAC, Windows service, type library) and unregistered before deletion. Services named after
 * the files are stopped before file work and started after it. For applications of type "web", the
 * IIS service is stopped around file copying and removal and started again afterwards. Install
 * failures are logged and rethrown; during removal, files that cannot be deleted cause the folder
 * to be deleted on reboot instead.
 */
using System;
using System.IO;
using AltaVik.SetupInterop.Managed;
using AltaVik.SetupFramework.Installer.SetupConfig;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using AltaVik.SetupFramework.FileSystem;
using AltaVik.SetupFramework.ComServer;
using AltaVik.SetupFramework.GAC;
using AltaVik.SetupFramework.WindowsOS;
using AltaVik.SetupFramework.WebServer;
using AltaVik.SetupFramework.Services;
using AltaVik.SetupFramework.Log;

namespace AltaVik.SetupFramework.Installer
{
	/// <summary>
	/// Purpose of this class is to handle all config element of a SetupSite instance
	/// </summary>
	public class ConfigElementHandler
	{
		public static PreviousInstallation PrevState = PreviousInstallation.DVSETUP;

		/// <summary>
		/// Only START_REMOVE, START_REPAIR and START_INSTALL are acted on; other values do nothing.
		/// The finally block starts IIS for web applications even when installation throws, because
		/// InstallApplication skips its own restart on failure.
		/// </summary>
		public static void HandleApplication(ApplicationElement application)
		{
			try
			{
				switch(application.ApplicationAction)
				{
					case StartType.START_REMOVE:
					{
						RemoveApplication(application);
						InstallLog.Write(string.Format("{0} application removed.", application.ApplicationName));
						break;
					}
					case StartType.START_REPAIR:
					case StartType.START_INSTALL:
					{
						InstallApplication(application);
						InstallLog.Write(string.Format("{0} application installed.", application.ApplicationName));
						break;
					}
				}
			}
			finally
			{
				if (application.ApplicationType.ToLower() == "web")
					IISUtil.StartService();
			}
		}

		private static void RemoveApplication(ApplicationElement app)
		{
			// This turns false as soon as any file fails to be removed, which switches the folder
			// cleanup below from immediate deletion to deletion on reboot.
			bool deleteFSObjects = true;
			
			string installFolder = app.NewApplicationFolder;
			
			if (app.ApplicationType.ToLower() == "web")
				IISUtil.StopService();

			// Services are stopped and files removed only if the folder exists; when it is
			// missing, the code goes straight to the IIS and virtual directory cleanup.
			if (Directory.Exists(app.NewApplicationFolder))
			{
				StopAllApplicationServices(app);
			
				foreach(FileElement file in app.Files)
				{
					SetupConfigEventArgs args = new SetupConfigEventArgs();
					args.TagName = string.Format("Removing file {0}",file.Name);
					file.RaiseSetupEvent(file,args);

					if (!RemoveFile(file, app))
					{
						deleteFSObjects = false;
					}
				}
			}

			if (Directory.Exists(app.NewApplicationFolder))
			{
				if (deleteFSObjects)
				{
					// Folder contents go to FSUtil with an Uninstall folder under the collection's
					// RootFolder; RemoveFile passes the same path for single files.
					string trashFolder = Path.Combine((((ApplicationCollection)app.Parent).RootFolder),"Uninstall");
					FSUtil.DeleteFolderContents(app.NewApplicationFolder, trashFolder);
				}
				else
				{
					FSUtil.DeleteWithReboot(app.NewApplicationFolder);
				}
			}

			// IIS is restarted before the virtual directory is deleted. A failure to delete it is
			// only logged, so removal does not throw.
			if (app.ApplicationType.ToLower() == "web")
			{
				IISUtil.StartService();
				if (app.WebLocation != null && app.WebLocation.Length > 0)
				{
					InstallLog.Write(string.Format("Trying to delete virtual directory {0}",app.WebLocation));
					try
					{
						IISUtil.DeleteVDIR(app.WebLocation);
					}
					catch (Exception exc)
					{
						InstallLog.Write(string.Format("Error while trying to delete vdir {0}.", app.WebLocation),exc);
					}
				}
			}
		}

		private static void InstallApplication(ApplicationElement app)
		{
			InstallLog.Write("Installing application " + app.ApplicationName);

			// The website root given to IIS is the collection's RootSite with Root appended.
			string webSiteRoot = (((ApplicationCollection)app.Parent).RootSite);

			string installFolder = app.NewApplicationFolder;

			webSiteRoot = Path.Combine(webSiteRoot, "Root");

			StopAllApplicationServices(app);
			InstallLog.Write(string.Format("********For application {0} found location {1}",app.ApplicationName, installFolder));

			string tmpDir = null;
			// Website creation, folder creation and folder rights happen only on START_INSTALL; a
			// repair only recopies files into the existing folder.
			if (app.ApplicationAction == StartType.START_INSTALL)
			{
				//======================================================================
				// on a new installation the virtual directories are created and user
				// rights are set on the folders
				if (app.ApplicationType.ToLower().Trim() == "web")
				{
					try
					{
						IISUtil.CreateWebSite(installFolder, webSiteRoot, app.VirtualDirectory, out tmpDir);
						InstallLog.Write(string.Format("\tCreated Web Folder {0}.",app.VirtualDirectory));
					}
					catch (Exception exc)
					{
						InstallLog.Write(string.Format("\tThere was an error while trying to create the web folder for application {0}", app.ApplicationName),exc);
						throw exc;
					}
				}
				try
				{
					if (Directory.Exists(installFolder) == false)
					{
						Directory.CreateDirectory(installFolder);
					}

					if (app.ApplicationType.ToLower().Trim() == "web")
					{
						// The temp folder is given rights without a virtual directory, so on
						// Windows Server 2003 only IIS_WPG is granted there. The install folder
						// can also get the app pool account found through tmpDir.
						SetFolderRights(null, FSUtil.GetSystemTempFolder());
						SetFolderRights(tmpDir, installFolder);
					}
					
					InstallLog.Write(string.Format("\tCreated folder {0}.",installFolder));
				}
				catch (Exception exc)
				{
					InstallLog.Write(string.Format("\tThere was an error while trying to create the folder {0} for application {1}.",installFolder,app.ApplicationName),exc);
					throw exc;
				}

			}
				//======================================================================
				// copying/handling files
			if (app.ApplicationType.ToLower() == "web")
				IISUtil.StopService();
			// A failing file throws and ends the loop. Later files stay uncopied, services are not
			// restarted, and only the caller's finally restarts IIS.
			foreach (FileElement file in app.Files)
			{
				SetupConfigEventArgs args = new SetupConfigEventArgs();
				args.TagName = string.Format("Installing file {0}",file.Name);
				file.RaiseSetupEvent(file,args);
				try
				{
					if(!InstallFile(file, app))
					{
						throw new Exception(string.Format("\tThere was an error while trying to install file {0}.",file.Name));
					}
				}
				catch (Exception exc)
				{
					InstallLog.Write(string.Format("\tThere was an error while trying to install file {0}.",file.Name),exc);
					throw exc;
				}
			}

			StartAllApplicationServices(app);
			
			if (app.ApplicationType.ToLower() == "web")
				IISUtil.StartService();
			InstallLog.Write(string.Format("Finished installing application {0}",app.ApplicationName));
			InstallLog.Write("**************************************************");
			InstallLog.Write(Environment.NewLine+Environment.NewLine);
		}

		/// <summary>
		/// On Windows Server 2003, IIS_WPG gets rights to folder. If the virtual directory's app
		/// pool and its user name are both found, that account also gets rights to folder and to
		/// the system temp folder. On other versions, ASPNET gets rights to both folders.
		/// </summary>
		private static void SetFolderRights(string virtualDir, string folder)
		{
			if(OSInfo.GetCurrentWindowsVersion().WinOsVersion == OSInfo.WindowsVersion.VERSION_WIN_2K3)
			{
				FSUtil.SetUserRights("IIS_WPG",folder);
				string poolAccount = null;
				if (virtualDir != null && virtualDir.Length > 0)
				{
					string appPoolID = IISUtil.GetAppPoolID(virtualDir);
					if (appPoolID != null)
					{
						poolAccount = IISUtil.GetAppPoolUserName(appPoolID);
						if (poolAccount != null)
						{
							FSUtil.SetUserRights(poolAccount,folder);
							FSUtil.SetUserRights(poolAccount, FSUtil.GetSystemTempFolder());
							return;
						}
					}
				}
			}
			else
			{
				FSUtil.SetUserRights("ASPNET",folder);
				FSUtil.SetUserRights("ASPNET", FSUtil.GetSystemTempFolder());
			}
		}

		private static void StopAllApplicationServices(ApplicationElement app)
		{
			foreach (FileElement file in app.Files)
			{
				// This comparison with the enum name is case-sensitive, unlike the Enum.Parse
				// calls in InstallFile and RemoveFile, which ignore case.
				if (file.Action == FileAction.service.ToString())
				{
					// A service is identified by its file name without the extension, so
					// bin\Worker.exe stops the service named Worker.
					string name = Path.GetFileNameWithoutExtension(file.Name);
					StopServiceIfNeeded(name);
				}
			}
		}

		private static void StartAllApplicationServices(ApplicationElement app)
		{
			foreach (FileElement file in app.Files)
			{
				if (file.Action == FileAction.service.ToString())
				{
					string name = Path.GetFileNameWithoutExtension(file.Name);
					// The return code is only logged; a failed start does not stop the
					// installation.
					int ret = SrvUtil.StartService(name);
					InstallLog.Write(string.Format("StartService for {0} returned {1}.",name, ret));
				}
			}
		}

		private static bool InstallFile(FileElement file, ApplicationElement app)
		{	
			string fullLocation, relLocation;
			// Both paths must be set: FullLocation is the target, and RelativeLocation is the
			// source relative to FSUtil's current location.
			if ((fullLocation = file.FullLocation) == null || (relLocation = file.RelativeLocation) == null)
			{
				return false;
			}
			// For any action other than START_INSTALL, these two configuration files are reported
			// as installed without being copied, so their existing contents stay in place.
			if (app.ApplicationAction != StartType.START_INSTALL)
			{
				if (file.Name.ToLower() == "web.config" ||
					file.Name.ToLower() == "AltaVik.EscalationService.exe.config".ToLower())
				{
					return true;
				}
			}

			relLocation = Path.Combine(FSUtil.GetCurrentLocation(),relLocation);
						

			try
			{
				// An action string that names no FileAction member throws here; the catch below
				// logs and rethrows it.
				FileAction action = (FileAction)Enum.Parse(typeof(FileAction), file.Action, true);

				if (File.Exists(fullLocation))
				{					
					// Existing copies of these runtime DLLs are left untouched and counted as
					// installed.
					if (fullLocation.ToLower().IndexOf("msvcr70.dll") > 0 ||
						fullLocation.ToLower().IndexOf("msvcr71.dll") > 0)
					{
						return true;
					}
					if (FileAction.service == action)
					{
						ManageRemoveFileAction(fullLocation, action);
					}
					// The result of RemoveFile is not checked. If the old file is still present,
					// the two-argument File.Copy below throws because it does not overwrite.
					RemoveFile(file,app);
				}

				string dir = Path.GetDirectoryName(fullLocation);
				if (Directory.Exists(dir) == false)
				{
					Directory.CreateDirectory(dir);
					if (app.ApplicationType.ToLower() == "web")
					{
						// Newly created folders of a web application get the same kind of rights
						// as the install folder, with WebLocation used as the virtual directory.
						SetFolderRights(app.WebLocation, dir);
					}
				}

				File.Copy(relLocation, fullLocation);
				FileAttributes attr = File.GetAttributes(fullLocation);
				// Remove readonly attribute
				if ((attr & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
				{
					// Setting Normal clears every other attribute too, not just ReadOnly.
					File.SetAttributes(fullLocation, FileAttributes.Normal);
				}

				// The copied file is then registered according to its action, and that result
				// becomes the return value.
				bool bResult = ManageInstallFileAction(fullLocation, action);

				if (bResult)
					InstallLog.Write(string.Format("\tFile {0} installed.", fullLocation));
				else
					InstallLog.Write(string.Format("\tAn error occured while trying to install file {0}.", fullLocation));

				return bResult;
			}
			catch (Exception exc)
			{
				InstallLog.Write("\tError at file handling ", exc);
				throw exc;
			}
		}

		private static bool RemoveFile(FileElement file, ApplicationElement app)
		{
			// This is the same Uninstall path RemoveApplication uses; DeleteLockedFile receives it
			// with the file.
			string trashFolder = Path.Combine((((ApplicationCollection)app.Parent).RootFolder),"Uninstall");
			InstallLog.Write(string.Format("Entering RemoveFile for file {0}.", file.Name));

			string fullLocation;
			if ((fullLocation = file.FullLocation) == null)
			{
				InstallLog.Write(string.Format("File {0} has a null <FullPath>.",file.Name));
				return false;
			}
			try
			{
				// A file that is already gone counts as removed.
				if (File.Exists(fullLocation) == false)
				{
					return true;
				}

				FileAction action = (FileAction)Enum.Parse(typeof(FileAction), file.Action, true);
				// A failed unregistration is only logged, and deletion is still attempted.
				if (! ManageRemoveFileAction(fullLocation, action))
				{
					InstallLog.Write(string.Format("File {0} could not be managed according to its type {1}. The removal will continue.",fullLocation, file.Action));
				}
				if (FSUtil.DeleteLockedFile(fullLocation, trashFolder))
				{
					return true;
				}
				return false;	
			}
			catch 
			{
				// Any exception, including an unknown action string, becomes false instead of
				// propagating.
				return false;
			}	
		}

		/// <summary>
		/// Each registration helper signals success with 0. The physical action, and any action
		/// without its own case, succeed without doing anything.
		/// </summary>
		private static bool ManageInstallFileAction(string filePath, FileAction action)
		{
			switch (action)
			{
					// Files like OCX, COM, typically succeeds 
				case FileAction.com:		 
				case FileAction.systemcom:
					return ComRegUtil.RegisterComServer(filePath) == 0;
					// ComPlus SDKInstall.dll
				case FileAction.complus:
					/// uses managed wrapper!
					return ComRegUtil.InstallComPlus(filePath) == 0;
					// GAC Typically all Signed DLLS succeeds
				case FileAction.gac:
					return GacInstall.GACAdd(filePath) == 0;
					// NTService installation
				case FileAction.service:
				{
					string sName = Path.GetFileNameWithoutExtension(filePath);
					int ret = SrvUtil.InstallService(sName, filePath);
					// If the first install returns 1, the existing service is stopped and deleted.
					// Only if both calls return 0 is it installed again, and then the second
					// result decides; otherwise the first result stands.
					if (ret == 1 && 
						SrvUtil.StopService(sName) == 0 && 
						SrvUtil.DeleteInstalledService(sName) == 0)
					{
						ret = SrvUtil.InstallService(sName, filePath);
					}
					return ret == 0;
				}
				case FileAction.managedcom:
					/// uses managed wrapper!
					return ComRegUtil.InstallManagedCom(filePath) == 0;
				case FileAction.tlb:
					return ComRegUtil.RegisterTypeLib(filePath) == 0;
					// Not to do anything on the physical copy, this is done automaticly when / if needed!
				case FileAction.physical:
				default:
					return true;
			}
		}


		private static bool ManageRemoveFileAction(string filePath, FileAction action)
		{
			// Unlike installation, systemcom has no case here and falls to the default, so it is
			// not unregistered.
			switch (action)
			{
					// Files like OCX, COM, typically succeeds 
				case FileAction.com:		 
					return ComRegUtil.UnRegisterComServer(filePath) == 0;
					// ComPlus SDKInstall.dll
				case FileAction.complus:
					/// uses managed wrapper!
					return ComRegUtil.UnInstallComPlus(filePath) == 0;
					// GAC Typically all Signed DLLS succeeds
				case FileAction.gac:
					// The GAC entry is removed by file name only, and GACRemove returns a bool
					// directly.
					return GacInstall.GACRemove(Path.GetFileName(filePath));
					// NTService removal
					// NOTE: If the service is still running then the removal will eventually fail on the next reboot!!!
					// Stop service first.
				case FileAction.service:
				{
					string sName = Path.GetFileNameWithoutExtension(filePath);
					int ret = SrvUtil.StopService(sName);
					// A stop result of 1 counts as success without deleting the service. A result
					// of 0 leads to deletion, whose result decides. Any other stop result fails.
					if (ret == 1)
					{
						return true;
					}
					if (ret == 0)
					{
						ret = SrvUtil.DeleteInstalledService(sName);
					}
					return ret == 0;
				}

				case FileAction.managedcom:
					/// uses managed wrapper!
					return ComRegUtil.UnInstallManagedCom(filePath) == 0;
				case FileAction.tlb:
					return ComRegUtil.UnRegisterTypeLib(filePath) == 0;
					// Not to do anything on the physical copy, this is done automaticly when / if needed!
				case FileAction.physical:
				default:
					return true;
			}
		}

		private static bool StopServiceIfNeeded(string serviceName)
		{
			// This uses ServiceUtil rather than SrvUtil, and its callers ignore the result.
			return ServiceUtil.StopService(serviceName) == 0;
		}
	}
}
