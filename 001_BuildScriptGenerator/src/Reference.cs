namespace BuildScriptGenerator
{
	/// <summary>
	/// Summary description for Reference.
	/// </summary>
	public class Reference
	{
		/// <summary>
		/// Full assembly path resolved from HintPath, or failing that from AssemblyName.
		/// </summary>
		public Reference(string fullFileName)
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
