using System.Runtime;

namespace AltaVik.SetupInterop.Managed
{
	/// <summary>
	/// Sealed with no members, so only the default constructor exists.
	/// </summary>
	public sealed class ServiceUtil
	{

	}

}
