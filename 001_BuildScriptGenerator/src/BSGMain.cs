/*
 * Walks a directory tree for .sln files, loads each one into a shared SolutionCollection and
 * writes a makefile from them. The start directory, given as the first argument, is also where the
 * config is read. The output file, given as the second argument with MyMakeFile.mak as the
 * default, resolves against the current directory. The config must be attached to the static
 * collection before the walk, because directory exclusion and web project lookup read it.
 */
using System;
using System.IO;

namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for BSGMain.
	/// </summary>
	class BSGMain
	{
		[STAThread]
		static void Main(string [] args)
		{
			string path = Environment.CurrentDirectory;
			string outputFile = Path.Combine(path, "MyMakeFile.mak");

			// Both arguments are combined with the current directory before path is reassigned, so
			// the output name never resolves under the first argument.
			if (args.Length > 1)
				outputFile = Path.GetFullPath(Path.Combine(path, args[1]));
				
			if (args.Length > 0)
				path = Path.GetFullPath(Path.Combine(path, args[0]));
								
			StreamWriter sw = new StreamWriter(outputFile);
			
			BSGConfig myBSGConfig = new BSGConfig();
			if (!myBSGConfig.Load(path))
			{
				Console.WriteLine("Cannot load BSG_dev.xml or BSG_bld.xml.");
				Environment.ExitCode = 1;
				return;
			}
			solutions.BSGConfig = myBSGConfig;
			
			WorkOnDirectory(path, solutions);

            solutions.WriteHeader(sw);
			solutions.WriteAllTask(sw);
			
			foreach (DotNetSolution solution in solutions)
				solution.WriteSolution(sw);
				
			sw.Close();
		}

		public static void WorkOnDirectory(string path, SolutionCollection solutions)
		{
			DirectoryInfo			dirInfo = new DirectoryInfo(path);
			DirectoryExclusive		exclusive;
			
			exclusive = solutions.BSGConfig.IsDirectoryExcluded(path);
			
			if (exclusive == DirectoryExclusive.Recursive)
				return;
				
			// NotRecursive skips only this directory's solutions; its subdirectories are still
			// visited.
			if (exclusive != DirectoryExclusive.NotRecursive)
				foreach (FileInfo fileInfo in dirInfo.GetFiles())
					if (fileInfo.Extension.ToUpper() == ".SLN" && !solutions.BSGConfig.IsSolutionExcluded(fileInfo.FullName))
						WorkOnSolution(fileInfo.FullName);

			foreach (DirectoryInfo subDirInfo in dirInfo.GetDirectories())
				WorkOnDirectory(subDirInfo.FullName, solutions);
		}

		public static void WorkOnSolution(string path)
		{
			DotNetSolution dotNetSolution = new DotNetSolution();
			
			dotNetSolution.Solutions = solutions;
			// A solution with no loadable project returns false and is left out of the makefile.
			if (!dotNetSolution.Load(path))
				return;

			solutions.Add(dotNetSolution);
		}

		public static string FindProjectFile(string path, string project)
		{
			string fileName;

			/*	Strip away any leading path of the form something/something... */		
			if (project.LastIndexOf("/") > 0)
				project = project.Substring(project.LastIndexOf("/") + 1);

			fileName = Path.Combine(path, project);			
			if (System.IO.File.Exists(fileName))
				return Path.GetFullPath(fileName);
			else
			{
				DirectoryInfo dirInfo = new DirectoryInfo(path);

				foreach (DirectoryInfo subDirInfo in dirInfo.GetDirectories())
				{
					fileName = FindProjectFile(subDirInfo.FullName, project);
					if (fileName != null)
						return fileName;
				}
			}
			
			return null;
		}
		
		public static SolutionCollection		solutions = new SolutionCollection();
	}
}
