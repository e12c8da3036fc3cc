/*
 * Base for config elements that keeps an element's XML attributes in a name-value collection.
 * LoadAttributes fills it from a node, GetAttribute and SetAttribute read and change it, and
 * FlushAttributes writes it back out as attribute text. Subclasses supply the loading, saving and
 * tag members, and the setup event reports the element by its name attribute.
 */
using System.Xml;
using System.Collections.Specialized;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using System.Text;

namespace AltaVik.SetupFramework.Installer.SetupConfig.Abstracts
{
	/// <summary>
	/// Summary description for XmlConfigElement.
	/// </summary>
	public abstract class XmlConfigElement : IXmlConfigElement
	{
        protected string GetAttribute(string attributeName)
        {
            // NameValueCollection returns null for a missing key, so an absent attribute reads as
            // null.
            return _htAttributes[attributeName];
        }
        protected void SetAttribute(string attributeName, string val)
        {
            // An existing key is overwritten in place, and only a new key is added, because Add on
            // an existing key would append the value instead of replacing it.
            foreach(string key in _htAttributes.Keys)
            {
                if(key == attributeName)
                {
                    _htAttributes[attributeName] = val;
                    return;
                }
            }
            _htAttributes.Add(attributeName, val);
        }
		protected void LoadAttributes(XmlNode node)
		{
			// Replaces any earlier attributes, so calling it twice keeps only the second node's
			// set.
			_htAttributes = new NameValueCollection();
			foreach(XmlAttribute attribute in node.Attributes)
			{
				_htAttributes.Add(attribute.Name, attribute.Value);
			}
		}
		/// <summary>
		/// Values are escaped, so a quote or ampersand in a value still produces valid XML.
		/// </summary>
		protected string FlushAttributes()
		{
			StringBuilder sb = new StringBuilder();
			foreach(string attribute in _htAttributes.Keys)
			{
				// Each pair gets a space before and after, e.g. name a with value x&y gives '
				// a="x&amp;y" '.
				sb.AppendFormat(" {0}=\"{1}\" ", attribute, System.Security.SecurityElement.Escape(_htAttributes[attribute])); 
			}
            return sb.ToString();
		}
		#region events
        public event SetupEventHandler OnSetupEvent;

		public void RaiseSetupEvent()
		{
			SetupConfigEventArgs args = new SetupConfigEventArgs();
            // A non-empty name attribute wins over the tag name as the event's TagName.
            if(_htAttributes["name"] != null && _htAttributes["name"].Length > 0)
                args.TagName = _htAttributes["name"];
            else
    			args.TagName = this.TagName;
			      
			if (OnSetupEvent != null)
				OnSetupEvent(this, args);
		}

        public void RaiseSetupEvent(IXmlConfigElement sender, SetupConfigEventArgs args)
        {
            if (OnSetupEvent != null)
            {
                OnSetupEvent(sender, args);
            }
        }
        #endregion events
		#region abstractmethods
		public abstract void SaveToXml(ref XmlNode parentNode);
        public abstract string XmlString
        {
            get;
        }
		public abstract void LoadFromXml(XmlNode node);
        public abstract XmlNode ConfigNode
        {
            get;
        }
        public abstract  XmlDocument ConfigXmlDocument
        {
            get;
            set;
        }
        public abstract IXmlConfigElement Parent
        {
            get;
            set;
        }
        public abstract string TagName
        {
            get;
            set;
        }
		#endregion abstractmethods
        protected NameValueCollection _htAttributes = new NameValueCollection();
    }
}
