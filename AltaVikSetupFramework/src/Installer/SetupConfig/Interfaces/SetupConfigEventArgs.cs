/*
 * Event data with progress text in TagName and a Success flag.
 */
using System;

namespace AltaVik.SetupFramework.Installer.SetupConfig.Interfaces
{
	public class SetupConfigEventArgs:EventArgs
	{
		public string TagName;
		public bool Success;
	}
}
