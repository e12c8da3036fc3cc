/*
 * Represents one database version with its ordered Scripts collection. Install finds the owning
 * DataBaseElement two levels up the Parent chain and runs each script against it. Setup events
 * raised by the scripts are re-raised from this element.
 */
using System.Xml;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using AltaVik.SetupFramework.SqlSvr;


namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for DBVersionElement.
	/// </summary>
	public class DBVersionElement: XmlConfigElement
	{
		private ScriptCollection		_scripts			= new ScriptCollection();
		private IXmlConfigElement		_parent;

		public override string TagName
		{
			get { return "DBVersion";}
			set { }
		}

		#region overridden properties

		public override void SaveToXml(ref XmlNode parentNode)
		{

		}

		public override string XmlString
		{
			get
			{
				return string.Format("<{0} {2} >{1}</{0}>", TagName, _scripts.XmlString, FlushAttributes());
			}
		}

		public override void LoadFromXml (XmlNode node)
		{
			LoadAttributes(node);

			XmlNode scriptsNode = node["Scripts"];
			_scripts.LoadFromXml(scriptsNode);
			_scripts.OnSetupEvent +=new SetupEventHandler(_scripts_OnSetupEvent);
		}

		public override XmlNode ConfigNode
		{
			get { return null;}
		}

		public ScriptCollection Scripts
		{
			get { return _scripts; }
		}

		public override XmlDocument ConfigXmlDocument
		{
			get { return _parent.ConfigXmlDocument; }
			set {}
		}

		public override IXmlConfigElement Parent
		{
			get { return _parent; }
			set { _parent = value; }
		}
		#endregion overridden properties

		#region Properties

		
		/// <summary>
		/// The number of this version.
		/// </summary>
		public int Number
		{
			get 
			{
				int ret = 0;
				try
				{
					// A missing attribute or non-integer text gives 0.
					ret = int.Parse(GetAttribute("number"));
				}
				catch
				{
				}
                return ret;
			}
		}

		#endregion

		public void Install()
		{
			// Relies on the parent being the DBVersions collection, whose own parent
			// DataBaseElement sets when it loads. Scripts run in collection order, and the first
			// one that throws stops the rest.
			DataBaseElement db = Parent.Parent as DataBaseElement;

			foreach (ScriptElement script in _scripts)
				script.Run(db);			
		}


		#region event handling
		private void _scripts_OnSetupEvent(IXmlConfigElement sender, SetupConfigEventArgs args)
		{
			RaiseSetupEvent(sender,args);
		}
		#endregion event handling

	}
}
