/*
 * Enums shared across the generator: build configuration, project kind and directory exclusion
 * mode.
 */
using System;

namespace BuildScriptGenerator
{
   	public enum Configuration
	{
		Release,
		Debug
	}
	
	public enum Type
	{
		NotSupported,
		CSharp,
		VC,
		VB
	}
	
	public enum DirectoryExclusive
	{
		No,
		NotRecursive,
		Recursive
	}
}
