using System;
using System.Xml;
using System.IO;

using System.Data.SqlClient;
using System.Data.OleDb;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
using AltaVik.SetupFramework.SqlSvr;
using AltaVik.SetupFramework.FileSystem;
using AltaVik.SetupFramework.Log;
	
namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for DataBaseElement.
	/// </summary>
	public class DataBaseElement : XmlConfigElement
	{
		/// <summary>
		/// Holds the DBVersion children loaded from the DBVersions node.
		/// </summary>
		private DBVersionCollection		_versions	= new DBVersionCollection();
		private IXmlConfigElement		_parent;

		#region xmlconfigelement implementation

		public override void SaveToXml(ref XmlNode parentNode)
		{

		}

		public override string XmlString
		{
			get
			{
				return string.Format("<{0} {2} >{1}</{0}>", TagName, _versions.XmlString, FlushAttributes());
			}
		}

		public override void LoadFromXml (XmlNode node)
		{
			LoadAttributes(node);

			XmlNode dbVersions = node["DBVersions"];
			_versions.LoadFromXml(dbVersions);
			_versions.Parent = this;
			// Version events bubble up through this database element.
			_versions.OnSetupEvent +=new SetupEventHandler(_versions_OnSetupEvent);
		}

		public override XmlNode ConfigNode
		{
			get { return null; }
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

		public override string TagName
		{
			get { return "DataBase";}
			set {}
		}

		#endregion xmlelement implementation

		#region methods

		public string Tool
		{
			get { return GetAttribute("tool"); }
		}

		#endregion methods

		#region properties

        public DBVersionCollection Versions
		{
			get { return _versions; }
		}

		public string Name
		{
			get { return GetAttribute("name"); }
			set { SetAttribute("name",value); }
		}

		public string Password
		{
			get { return GetAttribute("password"); }
			set { SetAttribute("password",value); }
		}

		public string Server
		{
			get { return GetAttribute("server"); }
			set { SetAttribute("server",value); }
		}

		public string User
		{
			get { return GetAttribute("user"); }
			set { SetAttribute("user",value); }
		}

		public bool NTAuth
		{
			get 
			{	 
                bool ret=false;
				try
				{
					ret = bool.Parse(GetAttribute("ntauth")); 
				}
				catch
				{}
                return ret;
			}
			set { SetAttribute("ntauth",value.ToString()); }
		}

		public int Version
		{
			get 
			{ 
				try
				{
					// A missing, blank or non-numeric version reads as -1, never as an exception.
					if(_htAttributes["version"]==null || _htAttributes["version"].Trim().Length==0)
						return -1;
					return int.Parse(_htAttributes["version"].Trim());
				}
				catch
				{
					return -1;
				}
			}
			set { _htAttributes["version"]=value.ToString(); }
		}
		#endregion properties

		#region base functions

		/// <summary>
		/// Returns the connection string of the current DB. Parameter master indicates if
		/// the returned string will be to the master database
		/// </summary>
		/// <param name="master">Database. True for master false for the database specified in the Name attribute</param>
		/// <returns>Sql Server connection string</returns>
		public string GetSqlConnectionString(bool master)
		{
			// With master true the catalog is master, used to check for and create the database
			// before it exists.
			string dbname = (master)?"master":Name;

			// Windows authentication omits user and password; otherwise both are embedded and
			// Persist Security Info is on.
			if(NTAuth)
				return string.Format(@"Integrated Security=SSPI;Persist Security Info=False;Initial Catalog={0};Data Source={1}", 
                    dbname, Server);
			else
				return string.Format(@"Password='{0}';Persist Security Info=True;User ID={1};"+
					"Initial Catalog={2};Data Source={3}",(Password ?? "").Replace("'", "''"),User,dbname,Server);
		}

		/// <summary>
		/// Returns the connection string of the current DB. Parameter master indicates if
		/// the returned string will be to the master database
		/// </summary>
		/// <param name="master">Database. True for master false for the database specified in the Name attribute</param>
		/// <returns>Sql Server connection string</returns>
		public string GetOledbConnectionString(bool master)
		{
			// The OLE DB form is the SQL form with the SQLOLEDB provider prefixed.
			return "Provider=SQLOLEDB.1;" + GetSqlConnectionString(master);
		}
	
		public string DatabaseTool
		{
			get 
			{
				// The tool is looked up in database\tool under the current location, named by the
				// tool attribute.
				string tool = System.IO.Path.Combine(FSUtil.GetCurrentLocation(),"database" + Path.DirectorySeparatorChar + "tool" + Path.DirectorySeparatorChar);

                tool = System.IO.Path.Combine(tool,Tool);

                return tool;
			}
		}
		
		#endregion


		private void _versions_OnSetupEvent(IXmlConfigElement sender, SetupConfigEventArgs args)
		{
			RaiseSetupEvent(sender,args);
		}


	}
}
