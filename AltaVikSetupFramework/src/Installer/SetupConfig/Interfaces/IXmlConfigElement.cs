/*
 * The contract shared by config elements and collections: XML loading and text output, parent
 * links up the tree, the tag name and a setup event that parents forward upward.
 */
using System.Xml;

namespace AltaVik.SetupFramework.Installer.SetupConfig.Interfaces
{
	/// <summary>
	/// Summary description for IXmlElement.
	/// </summary>
	public interface IXmlConfigElement
	{
		void SaveToXml(ref XmlNode parentNode);
		string XmlString { get; }
		void LoadFromXml(XmlNode node);
		XmlNode ConfigNode { get; }
		XmlDocument ConfigXmlDocument { get; set; }
		IXmlConfigElement Parent { get; set; }
		string TagName { get; set; }

		event SetupEventHandler OnSetupEvent;
		void RaiseSetupEvent();
			
	}

	/// <summary>
	/// The sender is the element that raised the event, kept unchanged as it is forwarded up.
	/// </summary>
	public delegate void SetupEventHandler(IXmlConfigElement sender, SetupConfigEventArgs args);
}
