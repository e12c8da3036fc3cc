/*
 * Holds an installer's configuration: version numbers, title, assembly version markup, and the
 * Applications and DataBase sections. Load reads Config.xml from ApplicationFolder, LoadFromLog
 * reads a given file, and Save writes the configuration back. Both loaders parse the fixed
 * Configuration/Install layout and then hand the Applications and DataBase nodes to their element
 * objects. Events raised anywhere in those two trees are forwarded through the constructor's
 * subscriptions to OnSetupConfigEvent. InstallSteps derives a progress total from the loaded
 * applications.
 */
using System;
using System.Xml;
using AltaVik.SetupFramework.FileSystem;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Setup Configuration Manager . 
	/// </summary>
	public class SetupConfiguration 
	{
		
		public static readonly string ApplicationFolder;
		public static string QFS_KEY = null;
		public static string QFS_IV = null;


		static SetupConfiguration()
		{
			// ApplicationFolder is resolved once per process, and Load always reads Config.xml
			// from that folder.
			ApplicationFolder = FSUtil.GetCurrentLocation();
		}
		
		private string      _assemblyVersions;
		private int         _versionMinor;
		private int         _versionMajor;

		public ApplicationCollection _applications = new ApplicationCollection();
		public DataBaseElement       _database     = new DataBaseElement();

		public string SetupTitle = "AltaVik. Installer";
				
		public SetupConfiguration()
		{
			// These subscriptions connect both trees to OnSetupEvent, which republishes each event
			// on OnSetupConfigEvent.
			_applications.OnSetupEvent+=new SetupEventHandler(OnSetupEvent);			
			_database.OnSetupEvent+= new SetupEventHandler(OnSetupEvent);
		}


		#region Tag Name Static classes.

		public class ElementTagNames
		{
			public const string APPLICATION_TAG_NAME = "Application";
			public const string FILE_TAG_NAME        = "File";
			public const string DB_TAG_NAME          = "DataBase";
			public const string DB_VERSION_TAG_NAME  = "DBVersion";
			public const string SCRIPT_TAG_NAME      = "Script";
		};

		public class CollectionTagNames
		{
			public const string APPLICATIONS_TAG_NAME = "Applications";
			public const string FILES_TAG_NAME        = "Files";
			public const string DB_VERSIONS_TAG_NAME  = "DBVersions";
			public const string SCRIPTS_TAG_NAME      = "Scripts";
		}

		
		#endregion


		public const int     MinEncryptionVersion = 3;
		public const string  ConfigPath           = "Config.xml";
		public const string  RootTagName          = "Configuration";
		public const string  VersionTagName       = "Version";
		public const string  InstallTagName       = "Install";
		public const string  MinorVersionTagName  = "Minor";
		public const string  MajorVersionTagName  = "Major";
		public const string  DllVersionsTagName   = "assemblyVersion";
		
		public const string   TitleTagName       = "Title";
			
		
		public string   AssemblyVersions { get {return _assemblyVersions;} }

		
		public static SetupConfiguration   Load()
		{
			//Construct an config object.
			SetupConfiguration config = new SetupConfiguration ();
			
			//load the xml data from the configuration path.
			string path = System.IO.Path.Combine(ApplicationFolder,ConfigPath);
			XmlDocument doc = new XmlDocument();
			// With no resolver, external DTDs and entities referenced by the file are not fetched.
			doc.XmlResolver = null;
			doc.Load(path);

			XmlNode appNode   = doc[RootTagName]["Applications"];
			XmlNode dbNode    = doc[RootTagName]["DataBase"];
			// The XML indexers return null for a missing element. A file without a Configuration
			// root fails with NullReferenceException on the first of these lines, and one without
			// Install fails here, outside the try block.
			XmlNode versionnode   = doc[RootTagName][InstallTagName][VersionTagName];
			XmlNode assVerNode    = doc[RootTagName][InstallTagName][DllVersionsTagName];
			XmlNode titleNode = doc[RootTagName][TitleTagName];

			if(titleNode != null )
			{
				config.SetupTitle = titleNode.InnerText;
			}


			if (assVerNode != null)
			{
				// InnerXml keeps any child markup, not just the text.
				config._assemblyVersions = assVerNode.InnerXml;
			}
			// A missing or non-numeric Minor or Major is ignored and leaves that number at 0.
			// Minor is parsed first, so if Minor fails, Major is not read either.
			try
			{
				config._versionMinor = Int32.Parse(versionnode[MinorVersionTagName].InnerText.Trim());
				config._versionMajor = Int32.Parse(versionnode[MajorVersionTagName].InnerText.Trim());
			}
			catch
			{}

			config._applications.LoadFromXml(appNode);
			config._database.LoadFromXml(dbNode);		

			return config;
		}

		/// <summary>
		/// Loads the first 2 applications from the origial setup config file.  used during uninstallation.
		/// </summary>
		public static SetupConfiguration LoadFromLog(string xmlDocPath)
		{
			if(xmlDocPath == null || xmlDocPath.Length==0)
			{
				return null;
			}

			//Construct an config object.
			SetupConfiguration config = new SetupConfiguration ();

			//load the xml data from the configuration path.
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			// This path reads no assemblyVersion element, so AssemblyVersions stays null for a
			// configuration loaded this way.
			doc.Load(xmlDocPath);

			XmlNode appNode   = doc[RootTagName]["Applications"];
			XmlNode dbNode    = doc[RootTagName]["DataBase"];
			XmlNode titleNode = doc[RootTagName][TitleTagName];

			if(titleNode != null )
			{
				config.SetupTitle = titleNode.InnerText;
			}
			


			XmlNode versionnode   = doc[RootTagName][InstallTagName][VersionTagName];
			try
			{
				config._versionMinor = Int32.Parse(versionnode[MinorVersionTagName].InnerText.Trim());
				config._versionMajor = Int32.Parse(versionnode[MajorVersionTagName].InnerText.Trim());
			}
			catch
			{}

			config._applications.LoadFromXml(appNode);
			config._database.LoadFromXml(dbNode);		

			return config;
		}


		/// <summary>
		/// calculates the number of installation steps . the number of the total 
		///  files of the selected establishments.
		/// </summary>
		public int    InstallSteps
		{
			get
			{
				int steps = 0;
				if(_applications == null )
				{
					return 0;
				}

				foreach(ApplicationElement elem in _applications)
				{
					// For example, three applications with 5, 3 and 2 files, where the second is
					// marked UNINSTALL, give 7 steps.
					if( elem.ApplicationAction != StartType.START_NONE  && elem.ApplicationAction != StartType.UNINSTALL)
					{
						steps += elem.Files.Count;
					}
				}
                
				return steps;
			}
		}

		public int  VersionMinor{ get {return _versionMinor;}}
		public int  VersionMajor{ get {return _versionMajor;}}

		public Version  Version
		{
			get
			{
				// Both numbers default to 0, giving version 0.0 when parsing failed. A negative
				// parsed value makes the Version constructor throw.
				return new Version(_versionMajor,_versionMinor);
			}
		}


		public  void Save(string location)
		{
			string file = System.IO.Path.Combine(location,ConfigPath);
			
			//just save the config file. 
			FSUtil.WriteTextToFile(file,GetSetupConfiguration());
		}

		/// <summary>
		/// Only the version, applications and database are written, and UID is written empty. Title
		/// and assemblyVersion are not written, so a saved file reloads with the default SetupTitle
		/// and a null AssemblyVersions.
		/// </summary>
		private const string SetupConfigHeader = 
			@"<?xml version=""1.0"" encoding=""utf-8"" ?>"+
			@"<Configuration>"+
			@"<Install><UID></UID><Version><Major>{0}</Major><Minor>{1}</Minor></Version></Install>{2} {3}"+
			@"</Configuration>";

		private string   GetSetupConfiguration()
		{
			//the configuration file content is now constructed using the above format string constant.
			return string.Format(SetupConfigHeader,_versionMajor,_versionMinor,_applications.XmlString,_database.XmlString);
		}

		// event is raised from within the configuration file .
		public event SetupEventHandler  OnSetupConfigEvent;


		// function is used in order to raise the event.
		private void  OnSetupEvent(IXmlConfigElement sender , SetupConfigEventArgs args)
		{
			// With no subscribers, the event is dropped.
			if(OnSetupConfigEvent != null)
				OnSetupConfigEvent(sender,args);
		}
		
	}
}
