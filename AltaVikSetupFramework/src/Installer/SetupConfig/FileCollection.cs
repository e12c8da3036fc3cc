/*
 * Groups file elements under a Files tag, with all behaviour inherited from XmlConfigCollection.
 */
using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for FileCollection.
	/// </summary>
	public class FileCollection : XmlConfigCollection
	{
		public FileCollection() : base("Files")
		{
		}
	}
}
