/*
 * Reads an XML configuration from a given directory and answers the generator's lookup questions:
 * which solutions and directories to skip, where the repository root is, and which physical folder
 * a web project URL maps to. Load must run first. It fills two Hashtables keyed by upper-cased
 * full paths and a list of virtual directories, and the query methods then read these.
 * Upper-casing on both insert and lookup makes the matching case-insensitive.
 */
using System;
using System.IO;
using System.Xml.XPath;
using System.Collections;

namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for BSGConfig.
	/// </summary>
	public class BSGConfig
	{
		public BSGConfig()
		{
		}
		
		public bool IsSolutionExcluded(string solution)
		{
			// Callers must pass a full path, because the keys were built with Path.GetFullPath.
			if (_excludedSolutions[solution.ToUpper()] == null)
				return false;
			else
				return true;
		}
		
		public DirectoryExclusive IsDirectoryExcluded(string path)
		{
			// The stored value is the Recursive attribute: "yes" in any case skips the whole
			// subtree, and any other value, even an empty one, skips only this directory's own
			// files.
			if (_excludedDirectories[path.ToUpper()] == null)
				return DirectoryExclusive.No;
			else
				return (((string)_excludedDirectories[path.ToUpper()]).ToUpper() == "YES")? DirectoryExclusive.Recursive: DirectoryExclusive.NotRecursive;
		}
		
		/// <summary>
		/// BSG_dev.xml is preferred over BSG_bld.xml. If neither exists, only the default
		/// repository root is set and Load still returns true.
		/// </summary>
		public bool Load(string BSGConfigDirectory)
		{
			try
			{
				string			BSGFile;
				
				BSGFile = Path.Combine(BSGConfigDirectory, "BSG_dev.xml");
				FileInfo	file = new FileInfo(BSGFile);
				if (!file.Exists)
				{
					BSGFile = Path.Combine(BSGConfigDirectory, "BSG_bld.xml");
					file = new FileInfo(BSGFile);
				}
				string		latestRoot = null; 
				if (file.Exists)
				{
					XPathDocument	document = new XPathDocument(BSGFile);
					XPathNavigator	navigator = document.CreateNavigator();
					XPathNodeIterator	iterator;
					
					iterator = navigator.Select("/BSGConfiguration/ExcludedFromBuild/Solutions/Solution/@Name");
					string solution;
					while (iterator.MoveNext())
					{
						solution = Path.GetFullPath(Path.Combine(BSGConfigDirectory, iterator.Current.Value));
						// Hashtable.Add throws on a repeated path, and the catch turns that into a
						// false result.
						_excludedSolutions.Add(solution.ToUpper(), solution);
					}
					
					iterator = navigator.Select("/BSGConfiguration/ExcludedFromBuild/Directories/Directory");
					while (iterator.MoveNext())
						_excludedDirectories.Add(Path.GetFullPath(Path.Combine(BSGConfigDirectory, (string)iterator.Current.Evaluate("string(@Name)"))).ToUpper(), (string)iterator.Current.Evaluate("string(@Recursive)"));
						
					iterator = navigator.Select("/BSGConfiguration/General/@LatestRoot");
					if (iterator.MoveNext())
						latestRoot = iterator.Current.Value;
						
					iterator = navigator.Select("/BSGConfiguration/VirtualDirectories/VirtualDirectory");
					while (iterator.MoveNext())
						_virtualDirectories.Add(new VirtualDirectory(((string)iterator.Current.Evaluate("string(@Alias)")).ToUpper(), (string)iterator.Current.Evaluate("string(@Directory)")));
				}
				
				if (latestRoot == null)
					latestRoot = "MyLatestBuild";
				// A relative LatestRoot, or the default, resolves under the config directory, so
				// MyLatestBuild with config directory C:\src gives C:\src\MyLatestBuild.
				_reposRoot = Path.GetFullPath(Path.Combine(BSGConfigDirectory, latestRoot));
			}
			catch
			{
				return false;
			}
			return true;
		}
		
		public string ReposRoot
		{
			get
			{
				return _reposRoot;
			}
		}
		
		public string PhysicalPathForWebServiceProject(string Url)
		{
			// The first alias that prefixes the upper-cased URL wins. What follows the alias and
			// one separator character is joined to the directory, so alias WEB with URL
			// web/Svc/Svc.csproj gives the directory plus Svc\Svc.csproj.
			foreach (VirtualDirectory vd in _virtualDirectories)
				if (Url.ToUpper().StartsWith(vd.Alias))
					return Path.GetFullPath(Path.Combine(vd.Directory, Url.Substring(vd.Alias.Length + 1)));
			
			return null;
		}
		
		private string					_reposRoot;
		private Hashtable 				_excludedSolutions = new Hashtable();
		private Hashtable 				_excludedDirectories = new Hashtable();
		private ArrayList 				_virtualDirectories = new ArrayList();
	}
}
