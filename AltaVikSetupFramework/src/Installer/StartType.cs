/*
 * Setup start modes; UNINSTALL is an alias with the same value as START_REMOVE.
 */
namespace AltaVik.SetupFramework.Installer
{
	public enum StartType{START_UNSET, START_NONE, START_REPAIR, START_INSTALL, 
							   START_CHANGE, START_REMOVE, UNINSTALL = START_REMOVE}
}
