using System;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Threading;

namespace AltaVik.SetupInterop.Managed
{
	/// <summary>
	/// Sealed with no members, so only the default constructor exists.
	/// Return codes of the members: 0 success, 1 the service does not exist (InstallService:
	/// already exists), any other value the Win32 error.
	/// </summary>
	public sealed class ServiceUtil
	{
		private const uint SC_MANAGER_CONNECT = 0x0001;
		private const uint SC_MANAGER_CREATE_SERVICE = 0x0002;
		private const uint SERVICE_QUERY_CONFIG = 0x0001;
		private const uint SERVICE_QUERY_STATUS = 0x0004;
		private const uint SERVICE_START = 0x0010;
		private const uint SERVICE_STOP = 0x0020;
		private const uint DELETE = 0x00010000;
		private const uint SERVICE_ALL_ACCESS = 0x000F01FF;

		private const uint SERVICE_WIN32_OWN_PROCESS = 0x00000010;
		private const uint SERVICE_AUTO_START = 0x00000002;
		private const uint SERVICE_ERROR_NORMAL = 0x00000001;
		private const uint SERVICE_CONTROL_STOP = 0x00000001;
		private const uint SERVICE_STOPPED = 0x00000001;

		private const int ERROR_SERVICE_REQUEST_TIMEOUT = 1053;
		private const int ERROR_SERVICE_ALREADY_RUNNING = 1056;
		private const int ERROR_SERVICE_DOES_NOT_EXIST = 1060;
		private const int ERROR_SERVICE_NOT_ACTIVE = 1062;
		private const int ERROR_SERVICE_EXISTS = 1073;
		private const int ERROR_INSUFFICIENT_BUFFER = 122;

		private const int StopTimeoutMilliseconds = 30000;

		[StructLayout(LayoutKind.Sequential)]
		private struct SERVICE_STATUS
		{
			public uint dwServiceType;
			public uint dwCurrentState;
			public uint dwControlsAccepted;
			public uint dwWin32ExitCode;
			public uint dwServiceSpecificExitCode;
			public uint dwCheckPoint;
			public uint dwWaitHint;
		}

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		private struct QUERY_SERVICE_CONFIG
		{
			public uint dwServiceType;
			public uint dwStartType;
			public uint dwErrorControl;
			public string lpBinaryPathName;
			public string lpLoadOrderGroup;
			public uint dwTagId;
			public string lpDependencies;
			public string lpServiceStartName;
			public string lpDisplayName;
		}

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern IntPtr OpenSCManager(string machineName, string databaseName, uint dwAccess);

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern IntPtr OpenService(IntPtr hSCManager, string lpServiceName, uint dwDesiredAccess);

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern IntPtr CreateService(IntPtr hSCManager, string lpServiceName, string lpDisplayName,
			uint dwDesiredAccess, uint dwServiceType, uint dwStartType, uint dwErrorControl, string lpBinaryPathName,
			string lpLoadOrderGroup, IntPtr lpdwTagId, string lpDependencies, string lpServiceStartName, string lpPassword);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool DeleteService(IntPtr hService);

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern bool StartService(IntPtr hService, int dwNumServiceArgs, string[] lpServiceArgVectors);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool ControlService(IntPtr hService, uint dwControl, ref SERVICE_STATUS lpServiceStatus);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool QueryServiceStatus(IntPtr hService, ref SERVICE_STATUS lpServiceStatus);

		[DllImport("advapi32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern bool QueryServiceConfig(IntPtr hService, IntPtr lpServiceConfig, int cbBufSize, out int pcbBytesNeeded);

		[DllImport("advapi32.dll", SetLastError = true)]
		private static extern bool CloseServiceHandle(IntPtr hSCObject);

		/// <summary>
		/// Marks the service for deletion; the control manager removes it once it is stopped.
		/// </summary>
		public static int DeleteService(string name)
		{
			return WithService(name, DELETE, delegate(IntPtr service)
			{
				return DeleteService(service) ? 0 : Marshal.GetLastWin32Error();
			});
		}

		/// <summary>
		/// Installs exePath as an automatically started service of its own process under
		/// LocalSystem, with name and display name both name; 1 when a service of that name exists.
		/// </summary>
		public static int InstallService(string name, string exePath)
		{
			IntPtr manager = OpenSCManager(null, null, SC_MANAGER_CONNECT | SC_MANAGER_CREATE_SERVICE);
			if (manager == IntPtr.Zero)
				return Marshal.GetLastWin32Error();
			try
			{
				IntPtr service = CreateService(manager, name, name, SERVICE_ALL_ACCESS, SERVICE_WIN32_OWN_PROCESS,
					SERVICE_AUTO_START, SERVICE_ERROR_NORMAL, "\"" + exePath + "\"", null, IntPtr.Zero, null, null, null);
				if (service == IntPtr.Zero)
				{
					int error = Marshal.GetLastWin32Error();
					return error == ERROR_SERVICE_EXISTS ? 1 : error;
				}
				CloseServiceHandle(service);
				return 0;
			}
			finally
			{
				CloseServiceHandle(manager);
			}
		}

		/// <summary>
		/// Stops the service and waits until it reports stopped; 0 also when it was not running.
		/// </summary>
		public static int StopService(string name)
		{
			return WithService(name, SERVICE_STOP | SERVICE_QUERY_STATUS, delegate(IntPtr service)
			{
				SERVICE_STATUS status = new SERVICE_STATUS();
				if (!QueryServiceStatus(service, ref status))
					return Marshal.GetLastWin32Error();
				if (status.dwCurrentState == SERVICE_STOPPED)
					return 0;
				if (!ControlService(service, SERVICE_CONTROL_STOP, ref status))
				{
					int error = Marshal.GetLastWin32Error();
					if (error != ERROR_SERVICE_NOT_ACTIVE)
						return error;
				}
				for (int waited = 0; status.dwCurrentState != SERVICE_STOPPED; waited += 250)
				{
					if (waited >= StopTimeoutMilliseconds)
						return ERROR_SERVICE_REQUEST_TIMEOUT;
					Thread.Sleep(250);
					if (!QueryServiceStatus(service, ref status))
						return Marshal.GetLastWin32Error();
				}
				return 0;
			});
		}

		/// <summary>
		/// Asks the control manager to start the service and returns without waiting for it to
		/// run; 0 also when it is already running.
		/// </summary>
		public static int QStartService(string name)
		{
			return WithService(name, SERVICE_START, delegate(IntPtr service)
			{
				if (StartService(service, 0, null))
					return 0;
				int error = Marshal.GetLastWin32Error();
				return error == ERROR_SERVICE_ALREADY_RUNNING ? 0 : error;
			});
		}

		/// <summary>
		/// Fills path with the service's command line (binary path) as registered.
		/// </summary>
		public static int GetServicePath(string name, ref string path)
		{
			string found = null;
			int ret = WithService(name, SERVICE_QUERY_CONFIG, delegate(IntPtr service)
			{
				int needed;
				QueryServiceConfig(service, IntPtr.Zero, 0, out needed);
				int error = Marshal.GetLastWin32Error();
				if (error != ERROR_INSUFFICIENT_BUFFER)
					return error;
				IntPtr buffer = Marshal.AllocHGlobal(needed);
				try
				{
					if (!QueryServiceConfig(service, buffer, needed, out needed))
						return Marshal.GetLastWin32Error();
					QUERY_SERVICE_CONFIG config = (QUERY_SERVICE_CONFIG)Marshal.PtrToStructure(buffer, typeof(QUERY_SERVICE_CONFIG));
					found = config.lpBinaryPathName;
					return 0;
				}
				finally
				{
					Marshal.FreeHGlobal(buffer);
				}
			});
			if (ret == 0)
				path = found;
			return ret;
		}

		private delegate int ServiceAction(IntPtr service);

		/// <summary>
		/// Opens the service with the access given, runs action on it and closes the handles;
		/// 1 when there is no such service.
		/// </summary>
		private static int WithService(string name, uint access, ServiceAction action)
		{
			IntPtr manager = OpenSCManager(null, null, SC_MANAGER_CONNECT);
			if (manager == IntPtr.Zero)
				return Marshal.GetLastWin32Error();
			try
			{
				IntPtr service = OpenService(manager, name, access);
				if (service == IntPtr.Zero)
				{
					int error = Marshal.GetLastWin32Error();
					return error == ERROR_SERVICE_DOES_NOT_EXIST ? 1 : error;
				}
				try
				{
					return action(service);
				}
				finally
				{
					CloseServiceHandle(service);
				}
			}
			finally
			{
				CloseServiceHandle(manager);
			}
		}
	}

}
