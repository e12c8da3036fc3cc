using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for ScriptCollection.
	/// </summary>
	public class ScriptCollection : XmlConfigCollection
	{
		/// <summary>
		/// Groups Script elements under a Scripts tag, with all behaviour inherited from
		/// XmlConfigCollection.
		/// </summary>
		public ScriptCollection() : base ("Scripts")
		{
		}
	}
}
