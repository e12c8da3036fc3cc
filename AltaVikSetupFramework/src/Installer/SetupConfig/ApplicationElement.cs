/*
 * Represents one Application entry: its attributes, kept through the inherited attribute helpers,
 * and a nested Files collection. LoadFromXml fills the attributes, loads the Files child and hooks
 * the collection's setup events, which are re-raised from this element so listeners higher up see
 * them. Folder and web location values are derived from the attributes and from the parent
 * ApplicationCollection, so Parent must be set before they resolve.
 */
using System;
using System.Xml;
using System.IO;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;
	


namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for ApplicationElement.
	/// </summary>
	public class ApplicationElement : XmlConfigElement
	{
		/// <summary>
		/// Set through Parent. ConfigXmlDocument is read from it, so reading that property with no
		/// parent throws.
		/// </summary>
		private IXmlConfigElement		_parent;
		private FileCollection			_files				= new FileCollection();

		public ApplicationElement()
		{
		}

		public override void SaveToXml(ref XmlNode parentNode)
		{

		}

		public override string XmlString
		{
			get
			{
				// The FlushAttributes text goes inside the opening tag and the Files XML becomes
				// the element body.
				return string.Format(@"<{0} {2} >{1}</{0}>", 
									TagName,
									_files.XmlString,
									FlushAttributes());
			}
		}

		public override void LoadFromXml (XmlNode node)
		{
			LoadAttributes(node);

            // Attributes load first. Then the first child element named Files is handed to the
            // collection, and only after loading is the event hooked and the collection's parent
            // set to this element.
            XmlNode filesNode = node["Files"];
			_files.LoadFromXml(filesNode);
			_files.OnSetupEvent +=new SetupEventHandler(_files_OnSetupEvent);
			_files.Parent = this;
		}


        public override XmlNode ConfigNode
		{
			get { return null;}
		}

		public override XmlDocument ConfigXmlDocument
		{
			get { return _parent.ConfigXmlDocument;}
			set { }
		}

		public override IXmlConfigElement Parent
		{
			get { return _parent; }
			set { _parent = value; }
		}

		public override string TagName
		{
			get { return "Application";}
			set { }
		}

		#region attributes

		public string ApplicationName
		{
			get { return GetAttribute("name"); }
			set { SetAttribute("name",value); }
		}

		public string VirtualDirectory
		{
			get	
			{ 
				// Falls back to the application name when the attribute is missing or empty.
				string temp = GetAttribute("virtualdir");
				if(temp==null || temp.Length==0)
					return ApplicationName;
				else 
					return temp;
			}
			set { SetAttribute("virtualdir",value); }
		}

		public bool Optional
		{
			get 
			{ 
                bool ret =false;
				try
				{
					// A missing attribute makes bool.Parse throw, and the catch turns that, like
					// any unparsable text, into false.
					ret = bool.Parse(GetAttribute("optional"));
				}
				catch
				{}
                return ret;
			}
		}

		public string ApplicationType
		{
			get { return GetAttribute("type"); }
			set { SetAttribute("type",value); }
		}

		public StartType ApplicationAction
		{
			get 
			{
				StartType ret = StartType.START_UNSET;
				string attr = GetAttribute("action");
				if(attr==null || attr.Length==0)
					return ret;
				// The parse ignores case, so "start_install" gives START_INSTALL and "uninstall"
				// gives START_REMOVE through the alias. Unknown names throw, because nothing here
				// catches them.
				ret = (StartType)Enum.Parse(typeof(StartType),attr,true);
				return ret;
			}
			set { SetAttribute("action",value.ToString()); }
		}


		public string Group
		{
			get { return GetAttribute("group"); }
			set { SetAttribute("group",value); }
		}


		public bool Installed
		{
			get 
			{ 
                string installed =GetAttribute("installed");
				if(installed==null || installed.Length==0)
					return false;

				try
				{
					return bool.Parse(installed);
				}
				catch
				{
					return false;
				}
			}
		}


		public string OldApplicationURL
		{
			get { return GetAttribute("oldapplicationurl"); }
			set { SetAttribute("oldapplicationurl",value); }
		}

		public string NewApplicationFolder
		{
			get 
			{ 
				try
				{
					// An explicit oldlocation always wins. Otherwise, for example, RootFolder
					// "C:\App", type "Web" and name "Portal" give C:\App\web\Portal, and any other
					// type goes under win. A null type or root throws and is caught, giving null.
					if(OldLocation==null || OldLocation.Length==0)
					{
						if(Parent!=null && Parent is ApplicationCollection)
						{
							string root = (Parent as ApplicationCollection).RootFolder;
							string appFolder=null;
							if(ApplicationType.ToLower()=="web")
							{
								appFolder = Path.Combine(root,"web");
								appFolder = Path.Combine(appFolder,ApplicationName);
							}
							else
							{
								appFolder = Path.Combine(root,"win");
								appFolder = Path.Combine(appFolder,ApplicationName);
							}
							return appFolder;
						}
						else
							return null;
					}
					else
						return OldLocation;
				}
				catch
				{
					return null;
				}
			}
		}

		public string RelativeApplicationFolder
		{
			get 
			{ 
				try
				{
					if(Parent!=null && Parent is ApplicationCollection)
					{
						string appFolder=null;
						// Builds the same path as NewApplicationFolder without the root, for
						// example web\Portal, and returns null when there is no
						// ApplicationCollection parent or when the type is null.
						if(ApplicationType.ToLower()=="web")
						{
							appFolder = "web";
							appFolder = Path.Combine(appFolder,ApplicationName);
						}
						else
						{
							appFolder = "win";
							appFolder = Path.Combine(appFolder,ApplicationName);
						}
						return appFolder;
					}
					else
						return null;
				}
				catch
				{
					return null;
				}
			}
		}

		public string WebLocation
		{
			get 
			{ 
				// An explicit weblocation wins. Otherwise RootSite "site" and virtual directory
				// "Portal" give site/Root/Portal, with backslashes turned into slashes. There is
				// no catch here, so the parent must be an ApplicationCollection.
				if(GetAttribute("weblocation")!=null && GetAttribute("weblocation").Length>0)
					return GetAttribute("weblocation");

				if((Parent as ApplicationCollection).RootSite == null || (Parent as ApplicationCollection).RootSite.Length == 0)
					return null;

				string dest = Path.Combine((Parent as ApplicationCollection).RootSite, "Root");
				dest = Path.Combine(dest, VirtualDirectory).Replace(@"\", "/");
				
				return dest;
			}
			set { SetAttribute("weblocation",value); }
		}

		public string OldLocation
		{
			get { return GetAttribute("oldlocation"); }
			set { SetAttribute("oldlocation",value); }
		}

		#endregion attributes

		#region properties

		public FileCollection Files
		{
			get { return _files; }
			// Mirrors LoadFromXml so that a replacement collection still points back here and
			// still forwards its events.
			set { _files = value; _files.Parent = this;  
				_files.OnSetupEvent +=new SetupEventHandler(_files_OnSetupEvent);
			}
		}

		#endregion properties


		private void _files_OnSetupEvent(IXmlConfigElement sender, SetupConfigEventArgs args)
		{
			// Passes on the original sender, so listeners learn which file element raised the
			// event.
			RaiseSetupEvent(sender,args);
		}
	}
}
