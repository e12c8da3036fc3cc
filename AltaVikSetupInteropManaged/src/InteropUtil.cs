/*
 * Converts between .NET strings and null-terminated ANSI strings in unmanaged global memory,
 * passed as sbyte pointers.
 */
using System;
using System.Runtime;
using System.Runtime.InteropServices;

namespace AltaVik.SetupInterop.Managed
{
	public sealed class InteropUtil
	{

		public static unsafe sbyte* ToUnmanagedString(string val)
		{
			System.IntPtr pIntPtr = Marshal.StringToHGlobalAnsi(val);

			if (IntPtr.Zero == pIntPtr)
			{
				// A null string comes back as a null pointer.
				return null;
			}

			unsafe
			{
				return (sbyte*)pIntPtr.ToPointer();
			}
		}

		public static unsafe string FromUnmanagedString(sbyte* val)
		{
			unsafe
			{
				IntPtr ip = new IntPtr(val);
				return Marshal.PtrToStringAnsi(ip);
			}
		}

	}

}
