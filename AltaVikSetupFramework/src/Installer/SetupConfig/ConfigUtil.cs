/*
 * Builds a FileCollection describing every file under a source folder, for generating a setup
 * configuration. FillCollection walks the folder tree recursively. BuildFileElement turns each
 * file into a FileElement. Its Location is the file's folder relative to the root, lowercased, and
 * its type and default action come from the file extension.
 */
using System;
using System.IO;

using AltaVik.SetupFramework.FileSystem;

// Utilities to generate setup config file

namespace AltaVik.SetupFramework.Installer.SetupConfig
{
	public class ConfigUtil
	{
		public ConfigUtil()
		{
			
		}

		public static FileCollection BuildFileCollection(string sourceDir)
		{
			FileCollection collection = new FileCollection();
			FillCollection(sourceDir,sourceDir,ref collection);
			return collection;
		}

		private static void FillCollection(string folder,string root,ref FileCollection col)
		{
			DirectoryInfo  dir = new DirectoryInfo(folder);
			FileSystemInfo[] infos = dir.GetFileSystemInfos();
			// The walk is depth first: a subfolder's files are added at the point the subfolder is
			// met, in the order GetFileSystemInfos returns the entries.
			foreach(FileSystemInfo info in infos)
			{
				if(info is DirectoryInfo)
				{
					string newFolder = info.FullName;
					FillCollection(newFolder,root,ref col);
				}
				if(info is FileInfo)
				{
					FileElement elem = BuildFileElement(info.FullName,root);
					col.Add(elem);
				}
			}
		}
	
		private static FileElement BuildFileElement(string file,string root)
		{
			FileElement elem = new FileElement();
			// A file directly inside the root gets an empty Location, because its folder equals
			// the root.
			elem.Location = SubtractPath(Path.GetDirectoryName(file),root);
			elem.Name = Path.GetFileName(file);			
			elem.Type = GetTypeByExt(Path.GetExtension(file)).ToString();
			elem.Action = GetFileDefaultAction(GetTypeByExt(Path.GetExtension(file))).ToString();
			return elem;
		}
		
		// This function removes the path of root folder from 
		//  the full path and lowercases the result. for ex. if 
		//  fullPath =c:\\1\\2\\Debug\\Bin & rootPath =C:\\1\\2 then
		//  this function will return debug\bin
		private static string SubtractPath(string fullPath,string rootPath)
		{
			string full = fullPath.ToLower() ;
			
			full=full.Replace(Path.AltDirectorySeparatorChar,Path.DirectorySeparatorChar);
			// The root is normalised the same way and stripped of any trailing separator. For
			// example, root C:/1/2/ becomes c:\1\2, which still matches c:\1\2\debug.
			full=full.Replace(rootPath.ToLower().Replace(Path.AltDirectorySeparatorChar,Path.DirectorySeparatorChar).TrimEnd(Path.DirectorySeparatorChar),"");
			
			if(full.StartsWith(Path.DirectorySeparatorChar.ToString()))
			{
				full = full.Remove(0,1);
			}
			return full;
		}

		private static FileType GetTypeByExt(string extension)
		{
			// Trimming and lowercasing make ".DLL " map to assembly. An empty extension falls
			// through to misc.
			string normalizedExtension = extension.Trim().ToLower();
			
			switch(normalizedExtension)
			{				
				case(".exe"):
					return FileType.exe;
				case(".dll"):
					return FileType.assembly;
				case(".ocx"):
					return FileType.com;
				case(".tlb"):
					return FileType.tlb;
				case(".aspx"):
				case(".ascx"):
				case(".htm"):
				case(".html"):
				case(".asmx"):
					return FileType.page;
				case(".config"):
					return FileType.config;
				default:
					return FileType.misc;
			}
		}

		private static FileAction GetFileDefaultAction(FileType fileType)
		{
			// Only tlb and com files get an action of their own. Every other type, including any
			// value not listed, gets Default.
			switch(fileType)
			{
				case(FileType.misc):
				case(FileType.assembly):
				case(FileType.page):
				case(FileType.config):
				case(FileType.exe):
					return FileAction.Default;
				case(FileType.tlb):
					return FileAction.tlb;
				case(FileType.com):
					return FileAction.com;
				default:
					return FileAction.Default;
			}
		}
	}
}
