/*
 * Four states of a prior installation, with NONE as the zero default.
 */
namespace AltaVik.SetupFramework.Installer
{
	public enum PreviousInstallation{NONE, DVSETUP, PREINSTALLER, INVALID}
}
