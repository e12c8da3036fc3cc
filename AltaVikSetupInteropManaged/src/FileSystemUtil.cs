using System;
using System.IO;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Security.AccessControl;

namespace AltaVik.SetupInterop.Managed
{
	/// <summary>
	/// Sealed with no members, so only the default constructor exists.
	/// </summary>
	public sealed class FileSystemUtil
	{
		private const int MOVEFILE_DELAY_UNTIL_REBOOT = 0x4;

		private const uint EWX_REBOOT = 0x2;
		private const uint SHTDN_REASON_MAJOR_APPLICATION = 0x00040000;
		private const uint SHTDN_REASON_MINOR_INSTALLATION = 0x00000002;
		private const uint SHTDN_REASON_FLAG_PLANNED = 0x80000000;

		private const uint TOKEN_ADJUST_PRIVILEGES = 0x20;
		private const uint TOKEN_QUERY = 0x8;
		private const uint SE_PRIVILEGE_ENABLED = 0x2;
		private const string SE_SHUTDOWN_NAME = "SeShutdownPrivilege";

		[StructLayout(LayoutKind.Sequential, Pack = 4)]
		private struct TOKEN_PRIVILEGES
		{
			public uint PrivilegeCount;
			public long Luid;
			public uint Attributes;
		}

		[DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern bool MoveFileEx(string lpExistingFileName, string lpNewFileName, int dwFlags);

		[DllImport("kernel32.dll")]
		private static extern IntPtr GetCurrentProcess();

		[DllImport("kernel32.dll", SetLastError = true)]
		private static extern bool CloseHandle(IntPtr hObject);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool OpenProcessToken(IntPtr processHandle, uint desiredAccess, out IntPtr tokenHandle);

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern bool LookupPrivilegeValue(string lpSystemName, string lpName, out long lpLuid);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool AdjustTokenPrivileges(IntPtr tokenHandle, bool disableAllPrivileges, ref TOKEN_PRIVILEGES newState, int bufferLength, IntPtr previousState, IntPtr returnLength);

		[DllImport("user32.dll", SetLastError = true)]
		private static extern bool ExitWindowsEx(uint uFlags, uint dwReason);

		/// <summary>
		/// Grants the user or group full control of the folder, inherited by its sub-folders and
		/// files; 0 on success, 1 on failure.
		/// </summary>
		public static int SetAllAccessForUserOnFolder(string user, string folder)
		{
			try
			{
				DirectorySecurity security = Directory.GetAccessControl(folder);
				security.AddAccessRule(new FileSystemAccessRule(user, FileSystemRights.FullControl,
					InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
					PropagationFlags.None, AccessControlType.Allow));
				Directory.SetAccessControl(folder, security);
				return 0;
			}
			catch
			{
				return 1;
			}
		}

		/// <summary>
		/// Has Windows delete the file, or the folder with everything in it, at the next restart;
		/// 0 on success, otherwise the Win32 error of the first entry that could not be scheduled.
		/// </summary>
		public static int DeleteFileWithReboot(string path)
		{
			if (Directory.Exists(path))
			{
				// Pending deletes run in the order they are registered, and a folder is removed only
				// when empty, so its contents go first.
				foreach (string file in Directory.GetFiles(path))
				{
					int ret = DeleteFileWithReboot(file);
					if (ret != 0)
						return ret;
				}
				foreach (string dir in Directory.GetDirectories(path))
				{
					int ret = DeleteFileWithReboot(dir);
					if (ret != 0)
						return ret;
				}
			}
			if (!MoveFileEx(path, null, MOVEFILE_DELAY_UNTIL_REBOOT))
			{
				return Marshal.GetLastWin32Error();
			}
			return 0;
		}

		/// <summary>
		/// Restarts the machine after enabling the shutdown privilege of this process; 0 when the
		/// restart has been started, otherwise the Win32 error.
		/// </summary>
		public static int Reboot()
		{
			IntPtr token;
			if (!OpenProcessToken(GetCurrentProcess(), TOKEN_ADJUST_PRIVILEGES | TOKEN_QUERY, out token))
			{
				return Marshal.GetLastWin32Error();
			}
			try
			{
				TOKEN_PRIVILEGES privileges = new TOKEN_PRIVILEGES();
				privileges.PrivilegeCount = 1;
				privileges.Attributes = SE_PRIVILEGE_ENABLED;
				if (!LookupPrivilegeValue(null, SE_SHUTDOWN_NAME, out privileges.Luid) ||
					!AdjustTokenPrivileges(token, false, ref privileges, 0, IntPtr.Zero, IntPtr.Zero) ||
					Marshal.GetLastWin32Error() != 0)
				{
					return Marshal.GetLastWin32Error();
				}
			}
			finally
			{
				CloseHandle(token);
			}
			if (!ExitWindowsEx(EWX_REBOOT, SHTDN_REASON_MAJOR_APPLICATION | SHTDN_REASON_MINOR_INSTALLATION | SHTDN_REASON_FLAG_PLANNED))
			{
				return Marshal.GetLastWin32Error();
			}
			return 0;
		}
	}

}
