using System.Xml;
using System.IO;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for FileElement.
	/// </summary>
	public class FileElement : XmlConfigElement
	{
		private IXmlConfigElement		_parent;

		public override string TagName
		{
			get { return "File";}
			set { }
		}

		#region xmlconfigelement implementation

		public override void SaveToXml(ref XmlNode parentNode)
		{

		}

		public override string XmlString
		{
			get
			{
				return string.Format("<{0} {1} ></{0}>", TagName, FlushAttributes());
			}
		}

		public override void LoadFromXml (XmlNode node)
		{
			LoadAttributes(node);
		}

		public override XmlNode ConfigNode
		{
			get { return null;}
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

		#endregion xmlelement implementation

		#region properties

		public string Name
		{
			get { return GetAttribute("name"); }
			set { SetAttribute("name",value); }
		}

		/// <summary>
		/// Folder of the file relative to the application folder; empty for the application root.
		/// </summary>
		public string Location
		{
			get { return GetAttribute("location"); }
			set { SetAttribute("location",value); }
		}

		public string Type
		{
			get { return GetAttribute("type"); }
			set { SetAttribute("type",value); }
		}

		/// <summary>
		/// A FileAction name.
		/// </summary>
		public string Action
		{
			get { return GetAttribute("action"); }
			set { SetAttribute("action",value); }
		}

		/// <summary>
		/// Where the file is installed: the application's NewApplicationFolder + Location + Name.
		/// </summary>
		public string FullLocation
		{
			get { return BuildLocation(Application == null ? null : Application.NewApplicationFolder); }
		}

		/// <summary>
		/// Where the file is taken from, relative to the setup folder: the application's
		/// RelativeApplicationFolder + Location + Name.
		/// </summary>
		public string RelativeLocation
		{
			get { return BuildLocation(Application == null ? null : Application.RelativeApplicationFolder); }
		}

		#endregion properties

		/// <summary>
		/// Expects the grandparent, above the Files collection, to be the ApplicationElement.
		/// </summary>
		private ApplicationElement Application
		{
			get { return Parent == null ? null : Parent.Parent as ApplicationElement; }
		}

		/// <summary>
		/// Errors here, such as a missing name, come back as null rather than an exception.
		/// </summary>
		private string BuildLocation(string appFolder)
		{
			try
			{
				if(appFolder==null)
					return null;
				string folder = Location==null ? appFolder : Path.Combine(appFolder,Location);
				return Path.Combine(folder,Name);
			}
			catch
			{
				return null;
			}
		}
	}
}
