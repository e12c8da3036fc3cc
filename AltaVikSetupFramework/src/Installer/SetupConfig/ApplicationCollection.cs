/*
 * Holds the Application elements read from an Applications node and adds lookup by name or by
 * group, plus site-wide settings stored as attributes of the collection itself. Both lookups walk
 * the inherited children list in order. The setting properties read and write the inherited
 * attribute collection under fixed keys. ApplicationElement reaches RootFolder and RootSite
 * through its Parent, so those two values shape every derived folder and web location.
 */
using System.Collections;

using AltaVik.SetupFramework.Installer.SetupConfig.Abstracts;
using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	/// <summary>
	/// Summary description for ApplicationCollection.
	/// </summary>
	public class ApplicationCollection : XmlConfigCollection
	{
		public ApplicationCollection() : base ("Applications")
		{
		}

		/// <summary>
		/// Returns the first child whose name matches exactly, with case counting, or null when
		/// none does. The foreach casts every child to ApplicationElement, so the collection must
		/// contain only those.
		/// </summary>
		public ApplicationElement GetApplication(string name)
		{
			foreach (ApplicationElement app in children)
			{
				if(app.ApplicationName==name)
					return app;
			}

			return null;
		}

		/// <summary>
		/// Always returns a new list, empty when nothing matches. A null group matches the
		/// applications that have no group attribute, because string equality treats two nulls as
		/// equal.
		/// </summary>
		public ArrayList GetApplicationsByGroup(string group)
		{
			ArrayList apps = new ArrayList();
            foreach (ApplicationElement app in children)
			{
				if(app.Group==group)
					apps.Add(app);
			}

			return apps;
		}

		#region properties

		public string RootSite
		{
			get { return _hAttributes["rootsite"]; }
			set { _hAttributes["rootsite"]=value; }
		}

		public string RootAddress
		{
			get { return _hAttributes["rootaddress"]; }
            // Overwrites the value when a key spelled exactly "rootaddress" already exists, and
            // otherwise adds the key, so the setter works whether or not the attribute was present
            // in the loaded XML.
            set
            {
                foreach (string att in _hAttributes.AllKeys)
                {
                    if (att == "rootaddress")
                    {
                        _hAttributes["rootaddress"] = value;
                        return;
                    }
                }
                _hAttributes.Add("rootaddress", value);


            }
		}

		public string RootFolder
		{
			get { return _hAttributes["rootfolder"]; }
			set { _hAttributes["rootfolder"]=value; }
		}

		public string SmtpServer
		{
			get { return _hAttributes["smtpserver"]; }
			set { _hAttributes["smtpserver"]=value; }
		}

		public string SmtpPassword
		{
			get { return _hAttributes["smtppassword"]; }
			set { _hAttributes["smtppassword"]=value; }
		}

		public int SmtpPort
		{
			// Falls back to 25 both for a missing or empty value and for text that is not an
			// integer. For example, "587" gives 587 and "abc" gives 25.
			get {
                    string port = _hAttributes["smtpport"];
                    if (port ==null || port.Length==0)
                        return 25;
                    
                    try
				    {
					    return int.Parse(port);
				    }
				    catch
				    {
					    return 25;
				    }
			}
			set { _hAttributes["smtpport"]=value.ToString(); }
		}
		public string SmtpUser
		{
			get { return _hAttributes["smtpuser"]; }
			set { _hAttributes["smtpuser"]=value; }
		}

		public bool SmtpRequiresAuth
		{
			// Missing or empty text gives false. bool.Parse ignores case, so "TRUE" gives true,
			// and anything it rejects, such as "yes", is swallowed and also gives false.
			get 
			{ 
                if(_hAttributes["smtprequiresauth"]==null 
                    || _hAttributes["smtprequiresauth"].Length==0)
                    return false;      
         
                bool ret=false;
                try
                {
                    ret = bool.Parse(_hAttributes["smtprequiresauth"]);
                }
                catch{}
				return ret; 
			}
			set { _hAttributes["smtprequiresauth"]=value.ToString(); }
		}

		     
        
        public string DVFormServerPassword
        {
			get { return _hAttributes["AltaVik.formserverpassword"]; }
			set { _hAttributes["AltaVik.formserverpassword"]=value; }
        }


		#endregion properties
	}
}
