/*
 * Pairs an alias with a physical directory; BSGConfig stores the alias upper-cased so that it
 * prefix-matches upper-cased URLs.
 */
namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for VirtualDirectory.
	/// </summary>
	public class VirtualDirectory
	{
		public VirtualDirectory(string alias, string directory)
		{
			_alias = alias;
			_directory = directory;
		}
		
		public string Alias
		{
			get
			{
				return _alias;
			}
		}
		
		public string Directory
		{
			get
			{
				return _directory;
			}
		}
		
		// Private variables
		private string		_alias;
		private string		_directory;
	}
}
