/*
 * Defines a fixed set of int-backed file actions numbered 0 to 9, with Default as the zero value.
 */
namespace AltaVik.SetupFramework.FileSystem
{
	/// <summary>
	/// Summary description for FileAction.
	/// </summary>
	public enum FileAction: int
	{
		Default		= 0,
		gac			= 1,
		com			= 2,
		complus		= 3,
		service		= 4,
		system		= 5,
		systemcom   = 6,
        managedcom  = 7,
        tlb         = 8,
        physical    = 9,
	}
}
