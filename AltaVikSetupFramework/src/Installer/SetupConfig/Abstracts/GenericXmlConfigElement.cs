/*
 * Offers the same members as the config element interface but does nothing with them. The
 * constructor and both methods are empty, the getters return null or an empty string, and the
 * setters discard their value. It does not declare IXmlConfigElement, so it cannot be passed where
 * that interface is expected.
 */
using System.Xml;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig.Abstracts
{
	/// <summary>
	/// Summary description for GenericXmlConfigElement.
	/// </summary>
	public class GenericXmlConfigElement
	{
        public GenericXmlConfigElement()
        {
		}
		public void SaveToXml(ref XmlNode parentNode)
		{
		}

        public string XmlString
        {
            get
            {
                return(null);
            }
        }

		public void LoadFromXml(XmlNode node)
		{
		}

        public XmlNode ConfigNode
        {
            get
            {
                return(null);
            }
        }

        public XmlDocument ConfigXmlDocument
        {
            get
            {
                return(null);
            }
            set
            {
            }
        }

        public IXmlConfigElement Parent
        {
            get
            {
                return(null);
            }
            set
            {
            }
        }

        public string TagName
        {
            get
            {
                return("");
            }
            set
            {
            }
        }
    }
}
