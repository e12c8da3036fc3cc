/*
 * Loads a native COM server DLL, calls one of its parameterless stdcall exports by name, and
 * returns that call's HRESULT or one built from the Win32 error; both public methods go through
 * CallEntryPoint.
 */
using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace AltaVik.SetupInterop.Managed
{
	public sealed class ComUtil
	{
		/// <summary>
		/// Matches DllRegisterServer and DllUnregisterServer: no arguments, an HRESULT back.
		/// </summary>
		[UnmanagedFunctionPointer(CallingConvention.StdCall)]
		private delegate int DllRegisterFunction();

		[DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
		private static extern IntPtr LoadLibrary(string lpFileName);

		[DllImport("kernel32.dll", CharSet = CharSet.Ansi, SetLastError = true)]
		private static extern IntPtr GetProcAddress(IntPtr hModule, string lpProcName);

		[DllImport("kernel32.dll", SetLastError = true)]
		private static extern bool FreeLibrary(IntPtr hModule);

		/// <summary>
		/// Calls DllRegisterServer of a native COM server (DLL or OCX); 0 (S_OK) on success,
		/// otherwise the HRESULT.
		/// </summary>
		public static int RegisterServer(string dllPath)
		{
			return CallEntryPoint(dllPath, "DllRegisterServer");
		}

		/// <summary>
		/// Calls DllUnregisterServer; 0 (S_OK) on success, otherwise the HRESULT.
		/// </summary>
		public static int UnRegisterServer(string dllPath)
		{
			return CallEntryPoint(dllPath, "DllUnregisterServer");
		}

		private static int CallEntryPoint(string dllPath, string entryPoint)
		{
			IntPtr module = LoadLibrary(dllPath);
			if (module == IntPtr.Zero)
			{
				// Turns the loader's Win32 error into an HRESULT, so callers get the same kind of
				// code on every failure path.
				return Marshal.GetHRForLastWin32Error();
			}
			try
			{
				IntPtr proc = GetProcAddress(module, entryPoint);
				if (proc == IntPtr.Zero)
				{
					return Marshal.GetHRForLastWin32Error();
				}
				DllRegisterFunction function = (DllRegisterFunction)Marshal.GetDelegateForFunctionPointer(proc, typeof(DllRegisterFunction));
				return function();
			}
			finally
			{
				// Runs only after the export returns, so the module stays loaded for the call;
				// early returns still unload it.
				FreeLibrary(module);
			}
		}
	}

}
