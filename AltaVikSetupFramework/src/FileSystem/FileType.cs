namespace AltaVik.SetupFramework.FileSystem
{
	/// <summary>
	/// Summary description for FileType.
	/// </summary>
	public enum FileType:int
	{
		/// <summary>
		/// Explicit int values; keep numbers fixed if they are persisted.
		/// </summary>
		misc			= 0,
		assembly		= 1,
		page			= 2,
		config			= 3,
		exe				= 4,
        tlb             = 5,
        com             = 6,
	}
}
