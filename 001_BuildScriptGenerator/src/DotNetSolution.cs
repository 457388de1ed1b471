/*
 * Parses one .sln file into its loadable projects and writes that solution's makefile rule. Load
 * reads each Project line and locates the project file by searching near the solution. For
 * localhost web projects it also tries the web root or a configured virtual directory.
 * WriteSolution then emits, in order, a comment list of outputs, the REFERENCES and FILES macros,
 * the target line with its dependencies, and the commands that rebuild both configurations and
 * copy outputs into the repository. The collection set through Solutions must be assigned before
 * Load, since web project lookup and later writing read its config.
 */
using System;
using System.IO;
using System.Collections;
using System.Text.RegularExpressions;

namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for Solution.
	/// </summary>
	public class DotNetSolution
	{
		public DotNetSolution()
		{
		}
		
		public void WriteSolution(StreamWriter sw)
		{
			WriteHeader(sw);
			WriteReferences(sw);
			WriteFiles(sw);
			WriteTask(sw);
			WriteBeforeBuild(sw);
			WriteDevenvBody(sw);
			WritePostBuild(sw);
		}
		
		private void WriteHeader(StreamWriter sw)
		{
			foreach (DotNetProject project in Projects)
				sw.WriteLine("# " + project.OutputFile);
			
			sw.WriteLine("SOLUTION_FILE = " + FullFileName);
		}
		
		private void WriteReferences(StreamWriter sw)
		{
			sw.Write("REFERENCES = ");
			foreach (DotNetProject project in Projects)
			{
				foreach (Reference reference in project.References)
					if (reference != null)
					{
						// Only references for which the collection gives an output file are
						// listed, and those matching one of this solution's own outputs by file
						// name are dropped.
						string outputFile = _solutions.GetOutputFile(reference.FullFileName);
						if (outputFile != null)
							if (!IsAnOutputFile(outputFile))
							{
								// Each entry starts with a backslash line continuation, so the
								// macro spans several lines and ends with the final WriteLine.
								sw.WriteLine("\\");
								sw.Write("\t\"" + outputFile + "\" ");
							}
					}
			}
			sw.WriteLine();
		}
		
		public void WriteFiles(StreamWriter sw)
		{
			sw.Write("FILES = ");
			foreach (DotNetProject project in Projects)
			{
				foreach (File file in project.Files)
					if (file != null)
					{
						string fullFileName = file.FullFileName;
						if (System.IO.File.Exists(fullFileName))
						{
							sw.WriteLine("\\");
							sw.Write("\t\"" + fullFileName + "\" ");
						}
					}
				// Each project file and finally the .sln itself are listed too, so editing them
				// also makes the target out of date.
				sw.WriteLine("\\");
				sw.Write("\t\"" + project.FullFileName + "\" ");
			}
			sw.WriteLine("\\");
			sw.Write("\t\"" + FullFileName + "\" ");
			sw.WriteLine();
		}

		public ArrayList Projects
		{
			get
			{
				return _projects;
			}
		}
		
		public bool Load(string solutionFile)
		{
			_fullFileName = solutionFile;
			StreamReader sr = null;
			try
			{
				string		line;
				sr = new StreamReader(solutionFile);
				
				// The first line is read and discarded before the scan for Project lines.
				line = sr.ReadLine();
				while ((line = sr.ReadLine()) != null)
				{
					if (line.StartsWith("Project"))
					{
						// Captures the second quoted field, the project path: in Project("{…}") =
						// "App", "App\App.csproj", "{…}" it gives App\App.csproj.
						string				pattern = "\", \"(?<project>.+)\", \"";
						Regex				re = new Regex(pattern);
						Match				match = re.Match(line);

						if (match.Success)
						{
							string			project = match.Groups["project"].Value;
							DotNetProject	dotNetProject = new DotNetProject(this);

							string projectFile = BSGMain.FindProjectFile(Path.GetDirectoryName(solutionFile), project);
							// Falls back to searching from the solution's parent directory.
							if (projectFile == null)
								projectFile = BSGMain.FindProjectFile(Path.GetDirectoryName(Path.GetDirectoryName(solutionFile)), project);
							
							if (projectFile == null && project.ToUpper().StartsWith("HTTP://LOCALHOST"))
							{
								// Skips the localhost prefix and the slash after it, then tries
								// the default web root before the configured virtual directories.
								projectFile = Path.Combine("c:\\inetpub\\wwwroot", project.Substring("HTTP://LOCALHOST".Length + 1));
								if (System.IO.File.Exists(projectFile))
									projectFile = Path.GetFullPath(projectFile);
								else
									projectFile = _solutions.BSGConfig.PhysicalPathForWebServiceProject(project);
							}
							
							if (dotNetProject.Load(projectFile))
								_projects.Add(dotNetProject);
						}
					}
				}
			}
			catch
			{
				return false;
			}
			finally
			{
				if (sr != null)
					sr.Close();
			}

			// A solution counts as loaded only if at least one of its projects loaded.
			return _projects.Count > 0;
		}
		
		public SolutionCollection Solutions
		{
			get
			{
				return _solutions;
			}
			
			set
			{
				_solutions = value;
			}
		}

		public string FullFileName
		{
			get
			{
				return _fullFileName;
			}
		}
		
		public bool IsAnOutputFile(string fileName)
		{
			foreach (DotNetProject project in _projects)
			{
				if (project.OutputFile == null)
					continue;
					
				if (Path.GetFileName(project.OutputFile).ToUpper() == Path.GetFileName(fileName).ToUpper())
					return true;
			}
			
			return false;
		}
		
		public void WriteTask(StreamWriter sw)
		{
			bool first = true;
			
			foreach (DotNetProject project in Projects)
			{
				if (project.OutputFile == null)
					continue;
				// Targets after the first go on continuation lines, and the colon and dependencies
				// follow on a last line of their own.
				if (!first)
				{
					sw.WriteLine("\\");
					sw.Write("\t");
				}
				sw.Write("\"" + project.DefaultReposFile + "\" ");
				if (first) first = false;
			}
			sw.WriteLine("\\");
			sw.WriteLine("\t: $(REFERENCES) $(FILES)");
		}
		
		public void WriteBeforeBuild(StreamWriter sw)
		{
			// The marker batch file names the solution being built. It is deleted only by the last
			// command of the rule, so after a failed command it is left behind.
			sw.WriteLine("\tECHO devenv \"$(SOLUTION_FILE)\" > WorkingOnSolution.bat");
		}
		
		public void WriteDevenvBody(StreamWriter sw)
		{
			sw.WriteLine("\tdevenv \"$(SOLUTION_FILE)\" /rebuild Debug");
			sw.WriteLine("\tdevenv \"$(SOLUTION_FILE)\" /rebuild Release");
		}
		
		/// <summary>
		/// Web services get only their Release assembly, copied into bin, with the site files one
		/// level up. Other projects get Release and Debug copies, plus the Debug .pdb files. A project
		/// with no output file gets nothing.
		/// </summary>
		public void WritePostBuild(StreamWriter sw)
		{   
			string path;
		
			foreach (DotNetProject project in Projects)
			{
				if (project.OutputFile == null)
					continue;
				if (_solutions.BSGConfig.ReposRoot != "")
				{
					if (project.IsWebService)
					{ 
						path = project.ReposPath(Configuration.Release);
					
						// Site files are copied to the web service folder and the assembly to its
						// bin subfolder, which is created first.
						sw.WriteLine("\tif not exist \"" + path + "\\bin\" md \"" + path + "\\bin\"");
					
						sw.WriteLine("\tcopy \"" + project.ProjectDirectory + "\\*.vsdisco\" \"" + path + "\"");
						sw.WriteLine("\tcopy \"" + project.ProjectDirectory + "\\*.config\" \"" + path + "\"");
						sw.WriteLine("\tcopy \"" + project.ProjectDirectory + "\\*.asax\" \"" + path + "\"");
						sw.WriteLine("\tcopy \"" + project.ProjectDirectory + "\\*.asmx\" \"" + path + "\"");

						sw.WriteLine("\tcopy \"" + project.FullOutputFile(Configuration.Release) + "\" \"" + path + "\\bin\"");
					}
					else
					{
						path = project.ReposPath(Configuration.Release);
					
						sw.WriteLine("\tif not exist \"" + path + "\" md \"" + path + "\"");
						sw.WriteLine("\tcopy \"" + project.FullOutputFile(Configuration.Release) + "\" \"" + path + "\"");

						path = project.ReposPath(Configuration.Debug);
					
						sw.WriteLine("\tif not exist \"" + path + "\" md \"" + path + "\"");
						sw.WriteLine("\tcopy \"" + project.FullOutputFile(Configuration.Debug) + "\" \"" + path + "\"");
						// Debug symbols are copied from the Debug output's folder alongside the
						// Debug assembly.
						sw.WriteLine("\tcopy \"" + Path.GetDirectoryName(project.FullOutputFile(Configuration.Debug)) + "\\*.pdb\" \"" + path + "\"");
					}
				}
                if (project.IsStrongNamed)
                {
                    // A strong-named assembly is installed into the global cache now and recorded
                    // in batch files under root\Release. These files redo the install, or undo it
                    // by assembly name.
                    sw.WriteLine("\tgacutil.exe /if \"" + project.FullOutputFile(Configuration.Release) + "\"");
                    sw.WriteLine("\techo gacutil.exe /if " + project.OutputFile + " >> \"" + Path.GetFullPath(Path.Combine(_solutions.BSGConfig.ReposRoot, "Release\\dogac.bat")) + "\"");
                    sw.WriteLine("\techo gacutil.exe /u " + Path.GetFileNameWithoutExtension(project.OutputFile) + " >> \"" + Path.GetFullPath(Path.Combine(_solutions.BSGConfig.ReposRoot, "Release\\undogac.bat")) + "\"");
                }
			}
			sw.WriteLine("\tif exist WorkingOnSolution.bat del /f WorkingOnSolution.bat");
			sw.WriteLine();
		 }
		
		// Private variables
		private SolutionCollection	_solutions;
		private string				_fullFileName;
		private ArrayList			_projects = new ArrayList();
	}
}
