/*
 * Maps an XML node to a new, empty config element chosen by the node's local name, so a namespace
 * prefix does not affect the choice.
 */
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using System.Xml;
namespace AltaVik.SetupFramework.Installer.SetupConfig
{
    /// <summary>
    /// This class creates SetupCore Xml Elements from an XmlNode
    /// </summary>
    public class ConfigElementFactory
    {
        public static IXmlConfigElement CreateXmlConfigElement(XmlNode node)
        {
            // Matching is exact and case-sensitive. Plural names give collections and singular
            // names give single elements; e.g. "Scripts" gives a ScriptCollection, while "scripts"
            // falls to the default.
            switch (node.LocalName)
            {
                case "Applications" :
                    return(new ApplicationCollection());
                case "DBVersions" :
                    return(new DBVersionCollection());
                case "Scripts" :
                    return(new ScriptCollection());
                case "Files" :
                    return(new FileCollection());
                case "Application" :
                    return(new ApplicationElement());
                case "DataBase" :
                    return(new DataBaseElement());
                case "File" :
                    return(new FileElement());
                case "Script" :
                    return(new ScriptElement());
                case "DBVersion" :
                    return(new DBVersionElement());
                // Any other name gives null, so callers must check the result.
                default :
                    return(null);
            }
        }
	}
}
