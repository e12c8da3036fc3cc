using System;
using System.Collections;
using System.IO;
using System.Diagnostics;
using System.DirectoryServices;
using System.Net;
using System.Net.Sockets;
using AltaVik.SetupFramework.Log;

namespace AltaVik.SetupFramework.WebServer
{
    /// <summary>
    /// Summary description for IIS.
    /// </summary>
    public class IISUtil
    {
        // Constants
        private const string ISAPI_FPEXT_NAME = "fpexedll.dll";
        /// <summary>
        /// Compared case-insensitively with the names under a site's Filters node; a match marks
        /// the site as STS.
        /// </summary>
        private const string ISAPI_STS_EXT_NAME = "stsfltr";

        private const string IIsWebServerClass = "IIsWebServer";
        private const string IIsWebVDirClass = "IIsWebVirtualDir";
        private const string IIsWebDirClass = "IIsWebDirectory";
        private const string IIsAppPoolClass = "IIsApplicationPool"; //IIS 6 app pool class
        private const string ApplicationPoolIdProp = "AppPoolId";
        private const string ScriptMapsProp = "ScriptMaps";
        private const string IsapiFiltersProp = "IIsFilters";
    
        /// <summary>
        /// Result of site detection. NONE means no known .aspx mapping was found or detection
        /// failed, STS means the filter is present (checked before script maps), and the other
        /// values name the framework folder the .aspx mapping points into.
        /// </summary>
        public enum DotNetIsapiFilter
        {
            NONE = 0,
            NET_10 = 1,
            NET_11 = 2,
            NET_20 = 3,
			NET_20x64 = 4,
            STS = 5,
        }

        /// <summary>
        /// Framework folders matched as lowercase substrings of an .aspx script map path. The
        /// Framework and Framework64 forms cannot match each other, since "framework\v2" is not
        /// part of "framework64\v2".
        /// </summary>
        public struct NetRelativePath
        {
            public const string NET_1_0 = @"Microsoft.NET\" + @"Framework\" + @"v1.0.3705";
            public const string NET_1_1 = @"Microsoft.NET\" + @"Framework\" + @"v1.1.4322";
            public const string NET_2_0 = @"Microsoft.NET\" + @"Framework\" + @"v2.0.50727";
            public const string NET_2_0x64 = @"Microsoft.NET\" + @"Framework64\" + @"v2.0.50727";
        }



        /// <summary>
        /// Snapshot of one IIS site. As filled by GetWebSites, name is the metabase key,
        /// description the ServerComment, location the ADSI path, physicalLocation the Path of the
        /// Root directory, and Addresses holds WebSiteAddress objects built from ServerBindings.
        /// </summary>
        public class WebSite
        {
            public readonly string name;
            public readonly string description;
            /// <summary>
            /// This is the location in the metabase. For example "IIS://localhost/3288970875".
            /// </summary>
            public readonly string location;
            public readonly string physicalLocation;
            public string props;
            public ArrayList Addresses = new ArrayList();

            public DotNetIsapiFilter DotNetFilter;

            public WebSite(string _name, string _desc, string _loc, string _physPath)
            {
                this.name = _name;
                this.description = _desc;
                this.location = _loc;
                this.physicalLocation = _physPath;
            }
        
            public override string ToString ()
            {
                // Needs at least one address; an empty list throws here.
                return string.Format("{0} ({1})", this.Addresses[0].ToString(), physicalLocation);
            }
        
            public void AddAddress (WebSiteAddress address)
            {
                this.Addresses.Add (address);
            }
        
            public bool HasHostNameBasedAddress
            {
                get
                {
                    // True as soon as one address has a host name; an empty list gives false.
                    foreach (WebSiteAddress address in Addresses)
                    {
                        if (!address.IsIpBased)
                            return true;
                    }
                
                    return false;
                }
            }
        
            public string RootVirtualFolder
            {
                get
                {
                    // Joined with Path.Combine like the other metabase paths in this class, so the
                    // platform separator goes between the site path and Root.
                    return Path.Combine(this.location, "Root");
                }
            }

            public WebSiteAddress DefaultAddress
            {
                get
                {
                    if (Addresses == null || Addresses.Count == 0)
                        return null;

                    return Addresses[0] as WebSiteAddress;
                }
            }

            /// <summary>
            /// One server binding split into host, IP and port; an empty string means that part was
            /// blank in the binding.
            /// </summary>
            public class WebSiteAddress
            {
                public string HostName = "";
                public string IPAddress = "";
                public string Port = "";
                public string appPoolID = "";
            
                public bool IsSecure = false;

                public override string ToString ()
                {
                    string format;
                    if (!IsSecure)
                        format = "http://" + "{0}" + ":" + "{1}";
                    else
                        format = "https://" + "{0}" + ":" + "{1}";

					// With neither host nor IP, the field itself is set to localhost, so after
					// ToString the address no longer counts as IP-based.
					if((this.HostName.Length==0)&&(this.IPAddress.Length==0))
						this.HostName="localhost";

                    if(Port == "80" || Port.Length == 0)
                    {
                        if(HostName.Length == 0)
                            return string.Format(format, IPAddress, (Port.Length == 0 ? "80" : Port)).Replace(":80", "");
                        else
                            return string.Format(format, HostName, (Port.Length == 0 ? "80" : Port)).Replace(":80", "");
                    }
                    else
                    {
                        if(HostName.Length == 0)
                            return string.Format(format, IPAddress, Port);
                        else
                            return string.Format(format, HostName, Port);
                    }
                }

                public bool IsIpBased
                {
                    get
                    {
                        return HostName == null || HostName.Length == 0;
                    }
                }
            }
        }

        /// <summary>
        /// Creates an IIsWebVirtualDir under the ADSI path parent, or reuses the child of that name
        /// when one exists. It points the directory at physicalLocation, creating that folder on
        /// disk if needed, and returns the entry's ADSI path in location. Settings are written to
        /// new and reused entries alike, but only a new entry gets a friendly name and an
        /// application root. ADSI errors outside the KeyType and Path step propagate after the
        /// finally block closes the entries; otherwise the result is true.
        /// </summary>
        public static bool CreateWebSite(string physicalLocation, string parent, string name, out string location)
        {
            location = null;
            bool alreadyExists = false;
            DirectoryEntry parentEntry = null;
            DirectoryEntry newVdir = null;
            try
            {
                parentEntry = new DirectoryEntry (parent);
                if (!Directory.Exists(physicalLocation))
                    System.IO.Directory.CreateDirectory(physicalLocation);


                if (!Exists(parentEntry, name))//Duplicate child names not allowed.
                {
    				// Create new in metabase
                    newVdir = parentEntry.Children.Add (name, IIsWebVDirClass);
                }
                else
                {
                    // Finds the existing child with the same lowercase name comparison that Exists
                    // uses.
                    foreach (DirectoryEntry childEntry in parentEntry.Children)
                    {
                        if (childEntry.Name.ToLower() == name.ToLower())
                        {
                            newVdir = childEntry;
                            alreadyExists = true;
                            break;
                        }
                    }
                }
                // A failure here is logged, and the remaining settings are still applied.
                try
                {
                    newVdir.Properties["KeyType"][0] = IIsWebVDirClass;
                    newVdir.Properties["Path"][0] = physicalLocation;
                }
                catch (Exception ex)
                {
                    InstallLog.Write("Error while trying to set some properties to the virtual directory. Schema is " + newVdir.SchemaClassName + ".", ex);
                }
                // AccessFlags=513 is read & Script only
                // 515 is Read, Write & Script
                newVdir.Properties["AccessFlags"][0] = 513;
                // Specifiy this is a FrontPage web
                newVdir.Properties["FrontPageWeb"][0] = 1;
        
                newVdir.Properties["AuthNTLM"][0] = true;
                newVdir.Properties["AuthAnonymous"][0] = true;
                
                // Commit the properties (writes to metabase)
                newVdir.CommitChanges();

                // Only a new entry gets AppFriendlyName, a parent commit, AppCreate and a second
                // commit, in that order.
                if (!alreadyExists)
                {
                    newVdir.Properties["AppFriendlyName"][0] = name;
                    parentEntry.CommitChanges();
                        

                    // Tell it to create an new application root at this location
                    newVdir.Invoke("AppCreate", new object [] {true}); //THis one is class dependant
                    
                    // Persist
                    newVdir.CommitChanges ();
                }
                location = newVdir.Path;
                newVdir.Close();
                parentEntry.Close();
                return true;
            }
            finally
            {
                if (newVdir != null)
                    newVdir.Close();
                if (parentEntry != null)
                    parentEntry.Close();
            }
        }

        /// <summary>
        /// Returns the AppPoolId of a virtual directory path. It returns null when the path is
        /// another class, lacks the property, or hits any ADSI error, since errors are swallowed.
        /// </summary>
        public static string GetAppPoolID(string virtualDir)
        {
            string ret = null;
            DirectoryEntry entry = null;
            try
            {
                entry = new DirectoryEntry (virtualDir);
                if(entry.SchemaClassName == IIsWebVDirClass &&
                    entry.Properties.Contains (ApplicationPoolIdProp) &&
                    entry.Properties[ApplicationPoolIdProp] != null)
                    ret = entry.Properties[ApplicationPoolIdProp][0].ToString();
            }
            catch{}
            finally
            {
                if(entry != null)
                    entry.Close ();
            }
            return ret;
        }

        /// <summary>
        /// Maps AppPoolIdentityType to an account name. Types 0 to 2 give the built-in SYSTEM,
        /// LOCAL SERVICE and NETWORK SERVICE accounts. Types 3 and 4 return the WAMUserName value
        /// as stored. Any other value gives null.
        /// </summary>
        public static string GetAppPoolUserName (string appPoolName)
        {
            string ret = null;
            DirectoryEntry entry = null;
            try
            {
                // The pool name is appended under the AppPools node; errors here and below are not
                // caught and reach the caller.
                entry = new DirectoryEntry (Path.Combine("IIS://localhost/W3SVC/AppPools",  appPoolName));
                if(entry.SchemaClassName == IIsAppPoolClass)
                {
                    string identityFlag = entry.Properties["AppPoolIdentityType"][0].ToString().Trim();
                    // WAMUserName is read for every identity type before the switch, so a pool
                    // without that value makes the call throw even for types 0 to 2.
                    string userName = entry.Properties["WAMUserName"][0].ToString();
                    switch (identityFlag)
                    {
                        case "0": //LocalSystem
                            ret = @"NT AUTHORITY\SYSTEM";
                            break;

                        case "1": //LocalService
                            ret = @"NT AUTHORITY\LOCAL SERVICE";
                            break;

                        case "2": //NetworkService
                            ret = @"NT AUTHORITY\NETWORK SERVICE";
                            break;

                        case "3":
                        case "4":
                            ret = userName;
                            break;

                        default:
                            break;
                    }
                }
            }
            finally
            {
                if (entry != null)
                    entry.Close();
            }
            return ret;
        }

        /// <summary>
        /// Deletes a virtual or plain web directory, given by ADSI path, by removing it from its
        /// parent's children. Any other class is left alone and gives false.
        /// </summary>
        public static bool DeleteVDIR(string path)
        {
            bool ret = false;
            DirectoryEntry vdir = new DirectoryEntry(path);
            if (vdir.SchemaClassName == IIsWebVDirClass ||
                vdir.SchemaClassName == IIsWebDirClass)
            {
                vdir.RefreshCache();
                string name = vdir.Name;
                vdir.Parent.Children.Remove(vdir);
                vdir.Close();
                ret = true;
            }
            return ret;
        }

        public static string TranslateADSIToUrl (string adsiPath)
        {
            DirectoryEntry entry = new DirectoryEntry (adsiPath);
            if(entry.SchemaClassName == IIsWebServerClass &&
                entry.Properties.Contains ("ServerBindings") &&
                entry.Properties ["ServerBindings"] != null &&
                entry.Properties ["ServerBindings"].Count > 0)
            {
                WebSite.WebSiteAddress address = FormatAddress(entry.Properties["ServerBindings"][0].ToString());
                return address.ToString();
            }
            return null;
        }
        
        
        /// <summary>
        /// Lists every IIsWebServer child of W3SVC as a WebSite; other children are skipped by the
        /// class test. ADSI errors are not caught here.
        /// </summary>
        public static ArrayList GetWebSites ()
        {
            ArrayList sites = new ArrayList();
        
            DirectoryEntry entry = new DirectoryEntry("IIS://localhost/W3SVC");

            foreach (DirectoryEntry childEntry in entry.Children)
            {
                if (childEntry.SchemaClassName == IIsWebServerClass)
                {
                    // The site's key is parsed and used to rebuild its path, so a non-numeric key
                    // makes Convert.ToInt32 throw.
                    int siteID = Convert.ToInt32(childEntry.Name);

                    DirectoryEntry adsiWebSite = new DirectoryEntry(Path.Combine(entry.Path, siteID.ToString()));
                    // The Path property of the Root entry supplies the site's physical folder.
                    DirectoryEntry adsiVDir = new DirectoryEntry (Path.Combine(adsiWebSite.Path, "Root"));
                
                    WebSite webSite = new WebSite (adsiWebSite.Name, 
						adsiWebSite.Properties["ServerComment"].Value.ToString(), 
						adsiWebSite.Path, 
						adsiVDir.Properties["Path"].Value.ToString());

                    webSite.DotNetFilter = GetWebSiteFilter(webSite);
                
                    foreach (object serverBinding in adsiWebSite.Properties["ServerBindings"])
                    {
                        // Null binding values are skipped.
                        if (serverBinding != null)
                        {
                            webSite.AddAddress(FormatAddress(serverBinding.ToString()));
                        }
                    }
                
                    sites.Add(webSite);

					InstallLog.Write (string.Format("WEBSITE FOUND: {0} located in  {1} upgraded to {2}", webSite.location, webSite.physicalLocation, webSite.DotNetFilter));

                    adsiWebSite.Close();
                    adsiVDir.Close();
                }
                childEntry.Close();
            }
            entry.Close();
            return sites;
        }

        /// <summary>
        /// Flattens the sites to one WebSite per binding, copying name, paths and filter. E.g. a
        /// site with two bindings gives two entries, and a site with none gives none. The address
        /// objects are the same instances as in the list from GetWebSites.
        /// </summary>
        public static ArrayList GetWebSitesDetailed()
        {
            ArrayList baseList = GetWebSites();
            ArrayList finalList = new ArrayList();
            foreach (WebSite ws in baseList)
            {
                foreach (WebSite.WebSiteAddress address in ws.Addresses)
                {
                    WebSite singleAddressSite = new WebSite(ws.name, ws.description, ws.location, ws.physicalLocation);
                    singleAddressSite.AddAddress(address);
                    singleAddressSite.DotNetFilter = ws.DotNetFilter;
                    finalList.Add(singleAddressSite);
                }
            }

            return finalList;
        }

        private static WebSite.WebSiteAddress FormatAddress (string serverBindingString)
        {
            WebSite.WebSiteAddress address = new WebSite.WebSiteAddress();
            string [] spl = serverBindingString.Split (':');
            if(spl[0].Length == 0 && spl[2].Length == 0)
            {
                try
                {
                    address.HostName = Dns.GetHostName ();
                    if(address.HostName.Length == 0)
                        address.HostName = "localhost";
                }
                catch
                {
                    address.HostName = "localhost";
                }
            }
            else if (spl[0].Length == 0)
                address.HostName = spl[2]; /* host */
            else if (spl[2].Length == 0)
                address.IPAddress = spl[0]; /* ip */
            // The port is always the middle part, even when it is empty.
            address.Port = spl [1];
            return address;
        }

        /// <summary>
        /// Joins the InProcessIsapiApps values, one per line; an error stops the loop and returns
        /// what was built so far.
        /// </summary>
        private static string GetPropNames(DirectoryEntry entry)
        {
            string result = "";
            try
            {
                PropertyValueCollection props = entry.Properties["InProcessIsapiApps"];
                if(props != null)
                {
                    foreach (object s in props)
                    {
                        if(s != null)
                            result += s.ToString() + Environment.NewLine;
                    }
                }
            }
            catch {}
            return result;
        }

        /// <summary>
        /// Case-insensitive child name test; every comparison is also written to the install log.
        /// </summary>
        private static bool Exists(DirectoryEntry parent, string child)
        {
            foreach (DirectoryEntry entry in parent.Children)
            {
                
                InstallLog.Write(string.Format("We search for {0} and we find {1}", child.ToLower(), entry.Name.ToLower()));
                if (entry.Name.ToLower() == child.ToLower())
                    return true;
            }
            return false;

        }

        /// <summary>
        /// Runs iisreset /stop with no window and blocks until it exits; the exit code is not read.
        /// </summary>
        public static void StopService ()
        {
            ProcessStartInfo info = new ProcessStartInfo("iisreset.exe");
            info.Arguments = "/stop";
            info.CreateNoWindow = true;
            info.WindowStyle = ProcessWindowStyle.Hidden;
            Process p = Process.Start(info);
            p.WaitForExit();
        }
        /// <summary>
        /// Same as StopService but with no argument, which makes iisreset restart IIS.
        /// </summary>
        public static void ResetIIS ()
        {
            ProcessStartInfo info = new ProcessStartInfo("iisreset.exe");
            info.CreateNoWindow = true;
            info.WindowStyle = ProcessWindowStyle.Hidden;
            Process p = Process.Start(info);
            p.WaitForExit();
        }
        public static void StartService()
        {
            ProcessStartInfo info = new ProcessStartInfo("iisreset.exe");
            info.Arguments = "/start";
            info.CreateNoWindow = true;
            info.WindowStyle = ProcessWindowStyle.Hidden;
            Process p = Process.Start(info);
            p.WaitForExit();

        }

        /// <summary>
        /// Gives the ADSI path location a wildcard script map pointing at the ASP.NET ISAPI DLL of
        /// the version already mapped there. An existing "*" entry is replaced, otherwise one is
        /// added, and the change is committed. Every existing entry must contain a comma, or
        /// Substring throws.
        /// </summary>
        public static void AddFSScriptMap (WebSite webSite, string location)
        {
            DirectoryEntry entry = null;
            try
            {
                entry = new DirectoryEntry (location);
                PropertyValueCollection vc = entry.Properties[ScriptMapsProp];
                int count = vc.Count;
                bool found = false;
                for (int i=0; i < count; i++ )
                {
                    string map = vc[i].ToString();
                    int index = map.IndexOf(",");
                    if (map.Substring(0, index) == "*")
                    {
                        vc[i] = GetFSScriptMap(location);
                        found = true;
                        break;
                    }
                }
                if (!found)
                    vc.Add(GetFSScriptMap(location));

                entry.CommitChanges ();
            }
            finally
            {
                if(entry != null)
                    entry.Close();
            }
        }

        /// <summary>
        /// Returns a table from extension to full mapping string for a site or virtual directory;
        /// any other class gives an empty table. Only the first mapping of each extension is kept,
        /// and keys keep their case, e.g. ".aspx,c:\...\aspnet_isapi.dll,1,GET,HEAD,POST" is stored
        /// under ".aspx".
        /// </summary>
        public static Hashtable GetScriptMaps (string location)
        {
            string result = string.Format("LOG: Script maps for location {0} are: ", location);
            Hashtable maps = new Hashtable();
            DirectoryEntry entry = null;
            try
            {
                entry = new DirectoryEntry (location);
                if (entry.SchemaClassName == IIsWebVDirClass||
                    entry.SchemaClassName == IIsWebServerClass)
                {
                    int count = entry.Properties[ScriptMapsProp].Count;
                    for (int i=0; i < count; i++ )
                    {
                        string map = entry.Properties[ScriptMapsProp][i].ToString();
                        int index = map.IndexOf(",");
                        string extension = map.Substring(0, index);
                        result += string.Format("Extension = {0}, full path = {1}", extension, map) + Environment.NewLine;
                        if (!maps.ContainsKey(extension))
                            maps.Add(extension, map);
                    }
                    // The collected list is logged only when the class test passes.
                    InstallLog.Write (result);
                }
            }
            finally
            {
                if(entry != null)
                    entry.Close();
            }
            return maps;
        }

        /// <summary>
        /// Builds the wildcard map string from the .NET version found at location; NONE, STS and
        /// any other value fall back to the v1.1 folder. The folder is resolved through
        /// FSUtil.GetFRMWFolder, and the result has the shape
        /// "*,&lt;folder&gt;\aspnet_isapi.dll,0,GET, TRACE, HEAD, DEBUG".
        /// </summary>
        private static string GetFSScriptMap(string location)
        {
            string path = "";
            InstallLog.Write(string.Format("Getting script maps and .Net version for {0}.", location));
            Hashtable scriptMaps = GetScriptMaps (location);
            DotNetIsapiFilter ver = GetDotNetVersion(scriptMaps);
            InstallLog.Write (string.Format(".NET VERSION : For location {0} found .Net {1}", location, ver));
            switch (ver)
            {
                case DotNetIsapiFilter.NET_10:
                    path = @"Microsoft.NET\Framework\v1.0.3705";
                    break;
                case DotNetIsapiFilter.NET_11:
                    path = path=@"Microsoft.NET\Framework\v1.1.4322";
                    break;
                case DotNetIsapiFilter.NET_20:
                    path = path=@"Microsoft.NET\Framework\v2.0.50727";
                    break;
                case DotNetIsapiFilter.NET_20x64:
                    path = path = @"Microsoft.NET\Framework64\v2.0.50727";
                    break;
                default:
                    path = path=@"Microsoft.NET\Framework\v1.1.4322";
                    break;
            }
            return "*," + Path.Combine(FileSystem.FSUtil.GetFRMWFolder(path), "aspnet_isapi.dll") + ",0,GET, TRACE, HEAD, DEBUG";	
        
        }

        /// <summary>
        /// Reads MajorVersion and MinorVersion from the W3SVC Parameters registry key and joins
        /// them, e.g. 6 and 0 give "6.0". A missing key or value makes the call throw, since
        /// nothing is caught here.
        /// </summary>
        private static string GetIISVersion()
        {
            string ret = "0.0";
            Microsoft.Win32.RegistryKey key = null;
            try
            {
                key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey ("SYSTEM\\CurrentControlSet\\Services\\W3SVC\\Parameters", false);

                string majorVersion = key.GetValue (@"MajorVersion").ToString();
                string minorVersion = key.GetValue (@"MinorVersion").ToString();

                ret = majorVersion + "." + minorVersion;
            }
            finally
            {
                if (key != null)
                    key.Close();
            }
            return ret;
        }

        // walks the metabase hierarchy, finding paths
        // & translating into relative VDIRS
        public static void GetVirtualDirectoyPaths(ref ArrayList folders, string parent, ref Hashtable vdirPairs, string ROOT)
        {
            // Visits every child of a site, virtual directory or plain web directory and records
            // each physical folder once: folders gets the path in discovery order, and vdirPairs
            // maps it to the child's ADSI path. Both collections are shared across the recursive
            // calls and must be non-null. ROOT is the ADSI path of the root directory whose Path
            // is the base for plain web directories. Errors are logged and end only the current
            // call.
            string vdirPath;
            string schema;

            try
            {
                DirectoryEntry vdir = new DirectoryEntry(parent);

                try        //Some adsi entries may not have the schema property
                {
                    schema = vdir.SchemaClassName;
                }
                catch
                {
                    // An entry whose class cannot be read is skipped together with its subtree.
                    return;
                }

                if (schema == IIsWebVDirClass || schema == IIsWebDirClass || schema == IIsWebServerClass)
                {

                    if (vdir.Children != null)                //if we leave convencional vdirs, we need to look for no-vdir dirs
                    {
                        DirectoryEntry rootEntry = new DirectoryEntry(ROOT);
                        // The base is lowercased, so paths built for plain web directories are
                        // lowercase while virtual directory paths keep their stored case;
                        // vdirPairs compares keys exactly.
                        string path = rootEntry.Properties["Path"][0].ToString().ToLower();

                        foreach (DirectoryEntry childEntry in vdir.Children)
                        {
                            vdirPath = null;
                            // A virtual directory carries its own physical Path; a failed read
                            // leaves vdirPath null.
                            if (childEntry.SchemaClassName == IIsWebVDirClass)
                            {
                                try
                                {
                                    vdirPath = childEntry.Properties["Path"][0].ToString();
                                }
                                catch{}
                            }
                            if (childEntry.SchemaClassName == IIsWebDirClass)
                            {
                                //this it not a vdir, but we have to find it's path
                                try//to know if we have any physical dir far away as kit. We go thru the iis metabase in the same way we go thru the real file system and compare paths
                                {
                                    string relative = "";
                                    DirectoryEntry localEntry = childEntry;
                                    // Walks up to ROOT and builds the relative path. Because it
                                    // walks upward, each name is put in front, so "a/b"
                                    // becomes "a\b\".
                                    while ((localEntry.Parent != null) && (localEntry.Path.ToLower().Replace(@"\", "/") != ROOT.ToLower().Replace(@"\", "/")))
                                    {
                                        relative = localEntry.Name + @"\" + relative;
                                        localEntry = localEntry.Parent;
                                    }
                                    // The upward walk compares paths in lowercase with slashes
                                    // unified, and also stops at an entry with no parent. E.g.
                                    // with a base of c:\inetpub\wwwroot and relative a\b\, the
                                    // candidate is c:\inetpub\wwwroot\a\b\, kept only if that
                                    // folder exists on disk.
                                    if (Directory.Exists(Path.Combine(path, relative)))
                                        vdirPath = Path.Combine(path, relative);
                                }
                                catch (Exception ex)
                                {
                                    InstallLog.Write("There was an error while searching virtual folders", ex);
                                }
                            }

                            // A folder already in vdirPairs is not added again, but its subtree is
                            // still searched.
                            if (vdirPath != null && !vdirPairs.ContainsKey(vdirPath)) {
                        
                                folders.Add(vdirPath);
                                vdirPairs.Add(vdirPath, childEntry.Path);
                            }
                            // Recurses into every child; the class test at the top of that call
                            // decides whether its children are read.
                            GetVirtualDirectoyPaths(ref folders, childEntry.Path, ref vdirPairs, ROOT);
                        }
                    }
                }
            } catch (Exception e) {
                InstallLog.Write("Error while searching for virtual dirs", e);
            }

        }

        /// <summary>
        /// Reports STS when the site's Filters node has a child named stsfltr, which is checked
        /// first; errors while listing filters are ignored. Otherwise the result comes from the
        /// site-level script maps, and any other error gives NONE.
        /// </summary>
        private static DotNetIsapiFilter GetWebSiteFilter (WebSite webSite)
        {
            DirectoryEntry filters = null;
            try
            {
                string filtersPath = Path.Combine(webSite.location, "Filters");
                filters = new DirectoryEntry(filtersPath);
                if (filters != null)
                {
                    if (filters.Children != null)
                    {
                        try
                        {
                            foreach (DirectoryEntry filter in filters.Children)
                            {
                                string name = filter.Name;
                                if (name != null)
                                {
                                    if (name.ToLower() == ISAPI_STS_EXT_NAME.ToLower())
                                    {
                                        return DotNetIsapiFilter.STS; 
                                    }
                                }
                            }
                        }
                        catch
                        {
                        }
                    }

                }
                Hashtable scriptMaps = GetScriptMaps(webSite.location);
                return GetDotNetVersion(scriptMaps);
            }
            catch
            {
                return DotNetIsapiFilter.NONE;
            }
            finally
            {
                try
                {
                    if (filters != null)
                    {
                        filters.Close();
                    }
                }
                catch
                {
                }
            }

        }
    
        /// <summary>
        /// Checks each key equal to .aspx ignoring case. The mapping is lowercased and its forward
        /// slashes turned into the platform separator, then tested for substrings in the order 1.0,
        /// 1.1, 2.0, 2.0 x64. E.g. c:\windows\microsoft.net\framework64\v2.0.50727\aspnet_isapi.dll
        /// gives NET_20x64. A mapping into any other folder lets the loop continue and ends in
        /// NONE.
        /// </summary>
        private static DotNetIsapiFilter GetDotNetVersion(Hashtable scriptMaps)
        {
            foreach (string ext in scriptMaps.Keys)
            {
                if (ext.ToLower() == ".aspx")
                {
                    string map = scriptMaps[ext].ToString();
                    InstallLog.Write (string.Format("LOG: GET_DOT_NET_VERSION: Found <ASPX> mapping with path {0}.", map));
					map = map.ToLower().Replace(Path.AltDirectorySeparatorChar.ToString(), Path.DirectorySeparatorChar.ToString());
                    if (map.IndexOf(NetRelativePath.NET_1_0.ToLower()) != -1)
                        return DotNetIsapiFilter.NET_10;
                    if (map.IndexOf(NetRelativePath.NET_1_1.ToLower()) != -1)
                        return DotNetIsapiFilter.NET_11;
                    if (map.IndexOf(NetRelativePath.NET_2_0.ToLower()) != -1)
                        return DotNetIsapiFilter.NET_20;
                    if (map.IndexOf(NetRelativePath.NET_2_0x64.ToLower()) != -1)
                        return DotNetIsapiFilter.NET_20x64;
                }
            }
            return DotNetIsapiFilter.NONE;
        }

        public IISUtil()
        {
        }
    }
}
