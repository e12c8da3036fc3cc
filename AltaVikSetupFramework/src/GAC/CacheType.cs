namespace AltaVik.SetupFramework.GAC
{
	/// <summary>
	/// Summary description for CacheType.
	/// </summary>
	public enum CacheType
	{
		/// <summary>
		/// Values are distinct powers of two, so they can combine as flags.
		/// </summary>
		Zap			= 1,
		GAC			= 2,
		Download	= 4,
	}
}
