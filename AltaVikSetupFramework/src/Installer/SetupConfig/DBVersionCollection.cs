/*
 * Groups DBVersion elements under a DBVersions tag. All behaviour comes from XmlConfigCollection.
 */
using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for DBVersionCollection.
	/// </summary>
	public class DBVersionCollection : XmlConfigCollection
	{
		public DBVersionCollection() : base("DBVersions")
		{
		}
	}
}
