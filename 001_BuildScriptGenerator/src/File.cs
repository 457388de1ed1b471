namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for File.
	/// </summary>
	public class File
	{
		/// <summary>
		/// Full path of one file listed in a project. Existence is not checked here.
		/// </summary>
		public File(string fullFileName)
		{
			_fullFileName = fullFileName;
		}
		
		public string FullFileName
		{
			get
			{
				return _fullFileName;
			}
		}
		
		// Private variables
		private string			_fullFileName;
	}
}
