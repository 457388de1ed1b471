/*
 * Loads one Visual Studio project file (C#, VB or C++) through XPath and answers what the makefile
 * needs: its source files, its references, where the Debug and Release outputs land, and where
 * they go in the repository. Load must succeed before the other members are used, since they query
 * the navigator it keeps. For C# and VB, output paths come from the project's own build settings;
 * for C++ they come from the linker tool. Repository paths come from the root in the owning
 * solution's collection config.
 */
using System;
using System.IO;
using System.Collections;
using System.Xml.XPath;

namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for DotNetProject.
	/// </summary>
	public class DotNetProject
	{
		public DotNetProject(DotNetSolution solution)
		{
			_solution = solution;
		}
		
		/// <summary>
		/// File name of the Release output only. It is null when the type is unsupported or the project
		/// names no output file, as a C++ project without a linker tool.
		/// </summary>
		public string OutputFile
		{
			get
			{
				return Path.GetFileName(FullOutputFile(Configuration.Release));
			}
		}
		
		public string FullOutputFile(Configuration configuration)
		{
			// Any value other than Release maps to Debug, matching the project's configuration
			// names.
			string config = (configuration == Configuration.Release)? "Release": "Debug";
			switch (this.Type)
			{
				case Type.CSharp:
					return GetFullOutputFile(config, "CSHARP");
				case Type.VC:
					return GetFullOutputFileForVC(config);
				case Type.VB:
					return GetFullOutputFile(config, "VisualBasic");
				default:
					return null;
			}
		}
		
		public ArrayList References
		{
			get
			{
				return _references;
			}
		}

		public string FullFileName
		{
			get
			{
				return _fullFileName;
			}
		}

		public ArrayList Files
		{
			get
			{
				return _files;
			}
		}
		
		public bool Load(string projectFile)
		{
			_fullFileName = projectFile;
			try
			{
				string extension = Path.GetExtension(projectFile);
				
				if (System.IO.File.Exists(projectFile))
				{
					// A file that exists with some other extension still loads as true but keeps
					// type NotSupported, so its OutputFile is null and the writers skip it.
					if (extension.ToUpper() == ".CSPROJ" || extension.ToUpper() == ".VCPROJ" || extension.ToUpper() == ".VBPROJ")
					{
						_document = new XPathDocument(projectFile);
						_navigator = _document.CreateNavigator();

						XPathNodeIterator	iterator;

						if ((bool)_navigator.Evaluate("boolean(VisualStudioProject/CSHARP)"))
						{
							_type = Type.CSharp;
							iterator = _navigator.Select("/VisualStudioProject/CSHARP/Build/References/Reference");
							FetchReferences(iterator);
							
							iterator = _navigator.Select("/VisualStudioProject/CSHARP/Files/Include/File");
							FetchFiles(iterator, "RelPath");
						}
						else if ((bool)_navigator.Evaluate("boolean(VisualStudioProject/@ProjectType='Visual C++')"))
						{
							// A C++ project whose Release linker tool names an empty output file
							// is rejected. With no linker tool at all it still loads, and its
							// output file is null.
							iterator = _navigator.Select("/VisualStudioProject/Configurations/Configuration[@Name='Release|Win32']/Tool[@Name='VCLinkerTool']");
							if (iterator.MoveNext())
							{
								if ((string)iterator.Current.Evaluate("string(@OutputFile)") == "")
									return false;
							}
							_type = Type.VC;

							iterator = _navigator.Select("/VisualStudioProject/Files/Filter/File");
							FetchFiles(iterator, "RelativePath");
						}
						else if ((bool)_navigator.Evaluate("boolean(VisualStudioProject/VisualBasic)"))
						{
							_type = Type.VB;
							iterator = _navigator.Select("/VisualStudioProject/VisualBasic/Build/References/Reference");
							FetchReferences(iterator);
							
							iterator = _navigator.Select("/VisualStudioProject/VisualBasic/Files/Include/File");
							FetchFiles(iterator, "RelPath");
						}
						else
						{
							Console.WriteLine("Project not supported.");
							return false;
						}
					}
				}
				else
				{
					Console.WriteLine("Project not found.");
					return false;
				}
			}
			catch
			{
				return false;
			}

			return true;
		}
		
		public string ProjectDirectory
		{
			get
			{
				return Path.GetDirectoryName(_fullFileName);
			}
		}

		private void FetchReferences(XPathNodeIterator iterator)
		{
			while (iterator.MoveNext())
			{
				// Only references that carry an AssemblyName are kept. HintPath is preferred,
				// otherwise the assembly name itself, and either is resolved against the project
				// directory, so ..\lib\A.dll in C:\p gives C:\lib\A.dll.
				if ((bool)iterator.Current.Evaluate("boolean(@AssemblyName)"))
				{
					string hintPath = (string)iterator.Current.Evaluate("string(@HintPath)");
					if (hintPath == null || hintPath == "")
						hintPath = (string)iterator.Current.Evaluate("string(@AssemblyName)");
						
					_references.Add(new Reference(Path.GetFullPath(Path.Combine(ProjectDirectory, hintPath))));
				}
			}
		}

		private void FetchFiles(XPathNodeIterator iterator, string attribute)
		{
			// The attribute differs by format: RelPath for C# and VB, RelativePath for C++.
			while (iterator.MoveNext())
				_files.Add(new File(Path.GetFullPath(Path.Combine(ProjectDirectory, (string)iterator.Current.Evaluate(String.Format("string(@{0})", attribute))))));
		}

		private string AssemblyName(string type)
		{
			string XPath = String.Format("/VisualStudioProject/{0}/Build/Settings", type);
			XPathNodeIterator iterator = _navigator.Select(XPath);
			
			if (iterator.MoveNext())
			{
                string ext = "";
                
				// Library gives .dll and Exe or WinExe give .exe. Any other type leaves the name
				// without an extension, so AssemblyName Core with Library gives Core.dll.
				switch ((string)iterator.Current.Evaluate("string(@OutputType)"))
				{
    				case "Library":
    				    ext = ".dll";
    				    break;
    				case "Exe":
    				    ext = ".exe";
    				    break;
    				case "WinExe":
    				    ext = ".exe";
    				    break;
                }
				return (string)iterator.Current.Evaluate("string(@AssemblyName)") + ext;
			}
			else
			{
				Console.WriteLine("Cannot get assembly name.");
				return null;
			}
		}
		
		private string GetFullOutputFile(string config, string type)
		{
			string assemblyName = AssemblyName(type);
			string XPath = String.Format("/VisualStudioProject/{0}/Build/Settings/Config[@Name='{1}']/@OutputPath", type, config);
			XPathNodeIterator iterator = _navigator.Select(XPath);

			// OutputPath is joined with the assembly name, so bin\Release\ plus Core.dll in
			// project directory C:\p gives C:\p\bin\Release\Core.dll.
			if (iterator.MoveNext())
				return Path.GetFullPath(Path.Combine(ProjectDirectory, Path.Combine(iterator.Current.Value, assemblyName)));
			else
			{
				Console.WriteLine("Cannot get output file for C# project.");
				return null;
			}
		}
		
		private string GetFullOutputFileForVB(string config)
		{
			return null;
		}
			
		private string GetFullOutputFileForVC(string config)
		{
			string outputFile = null;
			int index;

			string XPath = String.Format("/VisualStudioProject/Configurations/Configuration[@Name='{0}|Win32']/Tool[@Name='VCLinkerTool']/@OutputFile", config);
			XPathNodeIterator iterator = _navigator.Select(XPath);
			if (iterator.MoveNext())
				outputFile = iterator.Current.Value;
			else
				return null;
			
			// The $(OutDir) macro is found case-insensitively. The first nine characters, the
			// macro's length, are replaced by the configuration's OutputDirectory, so
			// $(OutDir)/App.exe with Release gives Release/App.exe, which is then resolved against
			// the project directory.
			index = outputFile.ToUpper().IndexOf("$(OUTDIR)");
			if (index > -1)
			{
				XPath = String.Format("/VisualStudioProject/Configurations/Configuration[@Name='{0}|Win32']/@OutputDirectory", config);
				iterator = _navigator.Select(XPath);
				if (iterator.MoveNext())
					outputFile = outputFile.Replace(outputFile.Substring(0, 9), iterator.Current.Value);
			}
				
			return Path.GetFullPath(Path.Combine(ProjectDirectory, outputFile));
		}

		public Type Type
		{
			get
			{
				return _type;
			}
		}

		public bool IsWebService
		{
			get
			{
				string XPath = null;
				
				// Only C# and VB projects can be web projects, and they are flagged by ProjectType
				// Web.
				switch (this.Type)
				{
					case Type.CSharp:
						XPath = "boolean(VisualStudioProject/CSHARP/@ProjectType='Web')";
						return (bool)_navigator.Evaluate(XPath);
					case Type.VB:
						XPath = "boolean(VisualStudioProject/VisualBasic/@ProjectType='Web')";
						return (bool)_navigator.Evaluate(XPath);
					default:
						return false;
				}
			}
		}

		public bool IsStrongNamed
		{
			get
			{
				// Scans each existing .cs or .vb source that matches the project type, line by
				// line, for a line starting with an AssemblyKeyFile attribute. A line holding an
				// empty string literal "" does not count, so the first such line without it makes
				// the project strong named.
				foreach (File file in Files)
					if ((Path.GetExtension(file.FullFileName).ToUpper() == ".CS" && this.Type == Type.CSharp) ||
						(Path.GetExtension(file.FullFileName).ToUpper() == ".VB" && this.Type == Type.VB))
						if (System.IO.File.Exists(file.FullFileName))
						{
							StreamReader sr = new StreamReader(file.FullFileName);
							
							string line;
							while ((line = sr.ReadLine()) != null)
								if ((line.StartsWith("[assembly: AssemblyKeyFile") && this.Type == Type.CSharp) ||
									(line.StartsWith("<Assembly: AssemblyKeyFile") && this.Type == Type.VB))
									if (line.IndexOf("\"\"") < 0)
									{
										// The reader is closed before this early return as well as
										// after a full scan.
										sr.Close();
										return true;
									}
										
							sr.Close();
						}	

				return false;
			}
		}

		public string ReposPath(Configuration configuration)
		{   
			string reposRoot = _solution.Solutions.BSGConfig.ReposRoot;
			string config = (configuration == Configuration.Release)? "Release": "Debug";
			
			// Web services go to root\WebServices\ plus the project file name without its
			// extension. Others go to root\Release or root\Debug, so root C:\r with Debug gives
			// C:\r\Debug.
			if (IsWebService)
				return Path.GetFullPath(Path.Combine(Path.GetFullPath(Path.Combine(reposRoot, "WebServices")), Path.GetFileNameWithoutExtension(FullFileName)));
			else
				return Path.GetFullPath(Path.Combine(reposRoot, config));
		}
		
		public string DefaultReposFile
		{
			get
			{
				// Uses the Release location in both branches: web outputs sit in its bin folder,
				// and other outputs sit directly in it.
				if (IsWebService)
					return Path.GetFullPath(Path.Combine(Path.GetFullPath(Path.Combine(ReposPath(Configuration.Release), "bin")), OutputFile));
				else
					return Path.GetFullPath(Path.Combine(ReposPath(Configuration.Release), OutputFile));
			}
		}
		
		// Private variables
		private DotNetSolution 			_solution; 
		private XPathDocument			_document = null;
		private XPathNavigator			_navigator = null;
		private string					_fullFileName = null;
		private ArrayList				_references = new ArrayList();
		private ArrayList				_files = new ArrayList();
		private Type					_type = Type.NotSupported;
	}
}
